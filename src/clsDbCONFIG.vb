''' <summary>
''' Reads and writes rows of a two-column key/value table named CONFIG on SQL Server, and defines a
''' strongly typed in-memory table and row shape for that table. Every data method is Shared and
''' comes in up to three flavours: one that opens and closes its own SqlConnection from
''' g_strConnectionString, one that runs on a connection the caller supplies, and one that also
''' enlists its command in the caller's SqlTransaction so several calls commit or roll back
''' together. Filtered queries turn each SqlParameter's name into a column reference, and sorted
''' queries pass their ORDER BY text through ValidateOrderBy before splicing it into the SQL. In
''' every method except GetValue, a failure other than ThreadAbortException is rethrown as an
''' ApplicationException naming the method and table, with the original kept as InnerException. The
''' query methods return untyped DataRow, DataTable and DataSet objects; the nested typed row, table
''' and event-args classes stand apart from them and talk to no database.
''' </summary>
Friend NotInheritable Class clsDbCONFIG

#Region " Public Class Methods "

    ''' <summary>
    ''' Adds one key/value row on a connection this method opens and closes itself, so the insert
    ''' commits on its own and cannot take part in a caller's transaction. Nothing here checks
    ''' whether the key already exists first; what a duplicate key does depends on how the table is
    ''' defined in the database, and any SqlException it raises arrives wrapped in
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String)
        Dim strSQL As String
        
        Try
            ' Both values travel as parameters, so quotes or brackets inside a key or value are
            ' sent as data and never change the shape of the statement.
            strSQL = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
            
            ' The Using block disposes the connection even when an exception leaves the block
            ' early, which hands it back to the connection pool.
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' No Size is given for the VarChar parameter, so the provider sizes it from
                    ' the length of the value being sent.
                    scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    ' A parameter whose Value is Nothing counts as not supplied and makes the
                    ' command fail, so a missing value is turned into DBNull.Value, which stores
                    ' SQL NULL in fldConfigValue.
                    If strfldConfigValue Is Nothing Then
                        scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If

                    ' The affected-row count returned by ExecuteNonQuery is ignored; a successful
                    ' return only means the server accepted the statement.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Close returns the connection to the pool at once; if an exception skips this
                ' line, the disposal at End Using still releases it.
                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            ' ThreadAbortException is rethrown unchanged so the general handler below does not
            ' wrap it in ApplicationException and change its type.
            Throw
        Catch ex As Exception
            ' The wrapper prefixes the method and table name to the original message and keeps the
            ' original exception as InnerException, so its stack trace and SQL error number stay
            ' available.
            Throw New System.ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts on a connection the caller owns; ExecuteNonQuery does not open connections, so
    ''' scConnection must already be open, and it is left open afterwards. If that connection has a
    ''' pending local transaction, use the overload that also takes the transaction, because
    ''' SqlCommand refuses to run without it.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String)
        Dim strSQL As String
        
        Try
            strSQL = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
            
            ' Disposing the command at End Using releases only the command; the caller's
            ' connection stays open for further calls.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                If strfldConfigValue Is Nothing Then
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                End If

                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Inserts inside the caller's transaction, which must have been started on scConnection; the
    ''' row becomes permanent only when the caller commits and disappears if the caller rolls back.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String)
        Dim strSQL As String
        
        Try
            strSQL = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
            
            ' The three-argument constructor sets the command's Transaction, which SqlCommand
            ' requires whenever its connection has a pending local transaction.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                If strfldConfigValue Is Nothing Then
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                End If

                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets fldConfigValue on the rows whose key equals strfldConfigKey, on a self-managed
    ''' connection. Because the affected-row count is discarded, an unknown key changes nothing and
    ''' raises no error; passing Nothing as the value writes SQL NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String)
        Dim strSQL As String
        
        Try
            ' The key appears only in the WHERE clause, so this statement can never rename a key.
            strSQL = "UPDATE [CONFIG] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"
            
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    ' Same Nothing-to-DBNull conversion as in Insert: a Nothing value would
                    ' otherwise leave the parameter unsupplied and the command would fail.
                    If strfldConfigValue Is Nothing Then
                        scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If

                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub

    Friend Shared Sub Update(ByVal strfldConfigKey As String, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Dim strSQL As String
        ' Collects one "[column] = @column" fragment per caller parameter, in the order the
        ' parameters were passed.
        Dim lstFields As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of fields from parameters
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                ' Each parameter name doubles as the placeholder and, without its '@', as the
                ' column name, so a name lacking the '@' is rejected; this throw happens inside
                ' the Try, so the caller sees it wrapped as "clsDbCONFIG.Update: Error updating
                ' record..." with this message appended.
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' TrimStart removes every leading '@', so "@fldConfigValue" becomes the bracketed
                ' column [fldConfigValue] while the placeholder keeps the full name
                ' "@fldConfigValue".
                lstFields.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
            Next
            ' With an empty parameter array the SET list is empty, the server rejects the
            ' resulting statement, and that error reaches the caller wrapped in
            ' ApplicationException.
            strSQL = "UPDATE [CONFIG] SET " & String.Join(", ", lstFields.ToArray()) & " WHERE [fldConfigKey] = @fldConfigKey"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' The key parameter is created here as VarChar rather than taken from the
                    ' caller, so the WHERE placeholder is always bound.
                    scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    ' AddRange attaches the caller's own SqlParameter objects; ADO.NET lets a
                    ' parameter belong to only one command's collection and nothing here removes
                    ' them afterwards, so pass fresh parameter objects on each call.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same single-value update as the self-managed overload, but on the caller's connection, which
    ''' must already be open because ExecuteNonQuery does not open it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String)
        Dim strSQL As String
        
        Try
            strSQL = "UPDATE [CONFIG] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"
            
            ' The command runs on the caller's connection without a transaction, so it fails if
            ' that connection has a pending local transaction; the overload taking stTransaction
            ' covers that case.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                If strfldConfigValue Is Nothing Then
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                End If

                ' As elsewhere, zero matching keys is not treated as an error.
                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Builds the SET list from the caller's parameters like the self-managed parameter overload,
    ''' then runs it on the caller's open connection without a transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Dim strSQL As String
        Dim lstFields As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of fields from parameters
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                ' A parameter without a leading '@' stops the update before any SQL is sent.
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Example: "@fldConfigValue" becomes "[fldConfigValue] = @fldConfigValue"; several
                ' parameters are later joined with ", ".
                lstFields.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
            Next
            strSQL = "UPDATE [CONFIG] SET " & String.Join(", ", lstFields.ToArray()) & " WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                ' Caller parameters are added after the key parameter; SqlClient matches them by
                ' name, not position, so the order does not matter to the statement.
                scCommand.Parameters.AddRange(aspParams)
                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Single-value update inside the caller's transaction; the change is visible to other commands
    ''' in the same transaction at once but is kept only if the caller commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String)
        Dim strSQL As String
        
        Try
            strSQL = "UPDATE [CONFIG] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"
            
            ' Passing stTransaction to the command is what lets it run on a connection that has a
            ' pending transaction.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                If strfldConfigValue Is Nothing Then
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                End If

                ' If the statement fails, the caller still owns the transaction and decides
                ' whether to roll it back; this method does neither commit nor rollback.
                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Parameter-driven update inside the caller's transaction, combining the SET-list building of
    ''' the parameter overloads with the transaction binding of the overload above.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Dim strSQL As String
        Dim lstFields As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of fields from parameters
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                ' Name validation runs before the command exists, so a bad name never reaches the
                ' server or the transaction.
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstFields.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
            Next
            ' Example with two parameters "@fldConfigValue" and "@fldConfigKey": the WHERE
            ' placeholder and a caller parameter would then share the name "@fldConfigKey", so the
            ' caller's parameters are expected to name only columns to change.
            strSQL = "UPDATE [CONFIG] SET " & String.Join(", ", lstFields.ToArray()) & " WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                scCommand.Parameters.AddRange(aspParams)
                ' Executes within stTransaction; the row count is discarded as in every Update
                ' overload.
                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Reads the whole table and returns its first row, or Nothing when the table is empty. There
    ''' is no ORDER BY, so which row comes first is left to the server; the adapter still loads
    ''' every row even though only one is returned.
    ''' </summary>
    Friend Shared Function GetDataRow() As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' The command text has no placeholders, so no parameters are added.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' SqlDataAdapter.Fill leaves an already open connection open, which is why the
                    ' explicit Close further down is still needed before End Using.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        Using dtDataTable As New System.Data.DataTable("CONFIG")
                            sdaAdapter.Fill(dtDataTable)
                            ' The Count check keeps Rows(0) from throwing on an empty table;
                            ' callers must test the result for Nothing.
                            If dtDataTable.Rows.Count > 0 Then
                                ' The row keeps a reference to its table, and DataTable.Dispose
                                ' does not clear the loaded data, so both columns remain readable
                                ' by the caller after this block ends.
                                drSingle = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        ' Returns Nothing if the table had no rows, otherwise the first row fetched.
        Return drSingle
    End Function
        
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            ' The WHERE fragments are built before any connection is opened, so a malformed
            ' parameter name fails fast.
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Trim removes '@' from both ends of the name, so "@fldConfigKey" becomes the
                ' column "fldConfigKey" inside brackets while the placeholder keeps the full name.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            ' WHERE is added only when at least one filter exists; otherwise the statement ends
            ' after FROM [CONFIG].
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' The parameter names in the collection must match the placeholders written
                    ' into strSQL above, which holds because both come from the same
                    ' ParameterName.
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        Using dtDataTable As New System.Data.DataTable("CONFIG")
                            sdaAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                drSingle = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function
    
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' The test looks at the parameter's Value, not its SqlDbType: a String gets LIKE,
                ' anything else gets "=". A Nothing or DBNull value is not a String, so it falls
                ' to "= @name", and a comparison with NULL matches no row under the default
                ' ANSI_NULLS setting.
                If TypeOf spCurrent.Value Is String Then
                    ' LIKE treats %, _ and [ in the value as pattern characters, so a literal
                    ' underscore in a searched key also matches any single character.
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                ' Mixed filters are combined with AND, e.g. a LIKE on fldConfigKey together with
                ' an equality on another parameter.
                strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' The same parameter objects supply both the LIKE patterns and the equality
                    ' values; their values are sent untouched.
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        Using dtDataTable As New System.Data.DataTable("CONFIG")
                            sdaAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                drSingle = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function

    ''' <summary>
    ''' Looks up the row for one key and returns it, or Nothing if the key is absent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal strfldConfigKey As String) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        
        Try
            ' Equality on the key; if the key column holds duplicates, only the first returned row
            ' is used below.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' AddWithValue infers NVarChar from a .NET String; a Nothing key leaves the
                    ' parameter without a value and the server reports it as not supplied, which
                    ' arrives wrapped in ApplicationException.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        Using dtDataTable As New System.Data.DataTable("CONFIG")
                            sdaAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' The single matching row is returned detached from any using
                                ' scope, as in the other GetDataRow overloads.
                                drSingle = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function

    ''' <summary>
    ''' Returns a new DataTable named "CONFIG" holding every row of the table; the caller owns it.
    ''' An empty database table still yields a DataTable, with columns but no rows.
    ''' </summary>
    Friend Shared Function GetDataTable() As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        ' Unlike the GetDataRow methods, the table is not in a Using block,
                        ' because it is the return value and must outlive this method.
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        ' Fill creates the fldConfigKey and fldConfigValue columns from the result
                        ' schema, since the new table starts without columns.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        ' The compiler accepts returning dtDataTable here because every path that reaches this
        ' line has assigned it inside the Try.
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Returns every row ordered by the validated strOrderBy. Example: "fldConfigValue DESC" gives
    ''' ... FROM [CONFIG] ORDER BY fldConfigValue DESC; an empty or unknown sort makes
    ''' ValidateOrderBy throw, which reaches the caller wrapped a second time as GetDataTable's
    ''' error.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            ' The sort text cannot be a parameter, so it is concatenated into the SQL;
            ' ValidateOrderBy runs first and returns the input only when every term names one of
            ' the two columns with an optional ASC or DESC.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Returns all rows matching every parameter by equality, as a new table named "CONFIG"; an
    ''' empty parameter array returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Example: parameter "@fldConfigValue" gives "[fldConfigValue] = @fldConfigValue".
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                ' Join here is the Visual Basic Strings.Join, which takes the array first and the
                ' separator second, the reverse of String.Join's argument order; both produce the
                ' same text.
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' Parameters are added before Fill executes the command; adding them after the
                    ' adapter is created would still work because the adapter keeps a reference to
                    ' this same command.
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Same column-from-name rule as the other filter builders: Trim strips the '@' and
                ' the result is bracketed.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' ORDER BY is appended after the optional WHERE, which is the order SQL requires;
            ' validation happens here, after the filter loop, so a bad parameter name is reported
            ' before a bad sort.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Strings get LIKE so wildcards in the value take effect; numbers, dates and other
                ' types keep exact equality.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' The choice between LIKE and "=" is made per parameter, so one call can mix both
                ' kinds of comparison.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' The sort is validated and appended only after the WHERE text is complete; an invalid
            ' sort throws before the connection is opened.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function

    ''' <summary>
    ''' Returns the rows whose key equals strfldConfigKey as a table named "CONFIG"; a missing key
    ''' gives an empty table rather than Nothing, unlike the GetDataRow overloads.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal strfldConfigKey As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' AddWithValue infers NVarChar from the String; a Nothing key leaves the
                    ' parameter unsupplied and the command fails.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Key lookup with a validated ORDER BY appended after the key filter; the sort only affects
    ''' order among rows sharing that key.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal strfldConfigKey As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            ' Example: strOrderBy "fldConfigValue DESC" gives ... WHERE [fldConfigKey] =
            ' @fldConfigKey ORDER BY fldConfigValue DESC.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dtDataTable = New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function

    ''' <summary>
    ''' Returns a new DataSet holding one table named "CONFIG" with every row; read it as
    ''' result.Tables("CONFIG").
    ''' </summary>
    Friend Shared Function GetDataSet() As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        ' The table-name argument makes Fill name the created table "CONFIG"
                        ' instead of the default "Table".
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' DataSet counterpart of GetDataTableSort: every row, ordered by the validated sort text, in a
    ''' DataSet table named "CONFIG".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            ' ValidateOrderBy throws on anything other than the two column names with an optional
            ' ASC or DESC; that exception is wrapped here as GetDataSet's error.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' DataSet counterpart of GetDataTable(params): equality filters joined with AND, no filter at
    ''' all when the array is empty.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' The '@' check above guarantees the placeholder and the column reference come
                ' from the same validated name.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' Equality filters plus validated sort, returned as a DataSet; the WHERE and ORDER BY are
    ''' assembled in that order before the connection is opened.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' Example: strOrderBy "fldConfigKey DESC" with no parameters gives SELECT ... FROM
            ' [CONFIG] ORDER BY fldConfigKey DESC.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE-filtered query returned as a DataSet with one "CONFIG" table; string parameters match
    ''' patterns, others match exactly.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Value type decides the operator: a String value gets LIKE, so passing a key as
                ' an Integer or other non-string value forces exact comparison.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' Validation of the sort happens after the filters are built and before any database
            ' work.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function

    ''' <summary>
    ''' Key lookup returned as a DataSet; result.Tables("CONFIG") has zero rows when the key does
    ''' not exist.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            ' Same statement and parameter handling as GetRecord(key) below, so the two return
            ' identical results.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Key lookup with a validated sort, returned as a DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function

    ''' <summary>
    ''' Fetches the record for one key as a DataSet with a single "CONFIG" table, identical in
    ''' content to GetDataSet(key); an absent key yields an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' AddWithValue sends the key as NVarChar; a Nothing key makes the server
                    ' report an unsupplied parameter.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Parameter-filtered record lookup returned as a DataSet; every parameter becomes an equality
    ''' test, joined with AND.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Example: parameters "@fldConfigKey" = "A" and "@fldConfigValue" = "1" give WHERE
                ' [fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE-capable record lookup returned as a DataSet; strings use LIKE and other values use "=".
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' A string value containing no wildcard still goes through LIKE, which compares it
                ' as an exact pattern.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddRange(aspParams)
                    
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        dsDataSet = New System.Data.DataSet()
                        sdaAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' Returns the first row of the whole table using the caller's connection, or Nothing when it
    ''' is empty; there is no ORDER BY, so the server chooses which row is first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.data.SqlClient.SqlConnection) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            ' No Open or Close here: the caller decides the connection's lifetime.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        ' Fill opens scConnection itself if it is closed and closes it again
                        ' afterwards; an already open connection is left open. If the connection
                        ' has a pending transaction, use the overload taking stTransaction
                        ' instead.
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            ' A returned row stays usable after its table leaves the Using block,
                            ' because disposing the table does not discard its loaded rows.
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function
        
    ''' <summary>
    ''' First row matching the equality filters, read through the caller's connection; Nothing when
    ''' no row matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                ' This overload uses String.Join (separator first), while several siblings use
                ' Visual Basic Join (array first); the generated WHERE text is the same.
                strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                ' As in the other parameter overloads, these SqlParameter objects become owned by
                ' this command's collection, so reuse fresh ones per call.
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function
    
    ''' <summary>
    ''' LIKE-capable first-row lookup on the caller's connection; returns Nothing when nothing
    ''' matches.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Only String values get LIKE; a parameter whose Value is Nothing is compared with
                ' "=" and therefore matches no row.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function

    ''' <summary>
    ''' Key lookup on the caller's connection, returning the first matching row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                ' AddWithValue infers NVarChar for the key; Nothing as the key makes the command
                ' fail with an unsupplied-parameter error.
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function

    ''' <summary>
    ''' Returns every row as a new "CONFIG" table through the caller's connection, which Fill opens
    ''' temporarily if it is closed.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.data.SqlClient.SqlConnection) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    ' The new table is owned by the caller once returned.
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Every row, sorted by the validated strOrderBy, read through the caller's connection; note
    ''' the sort text comes first in this signature.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            ' Sort validation runs before the command is created, so an invalid sort never touches
            ' the caller's connection.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Equality-filtered table read through the caller's connection; an empty parameter array
    ''' returns every row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' The bracketed column is taken from the parameter name, so a parameter must be
                ' named after a real column of CONFIG or the server rejects the query.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    ''' <summary>
    ''' Equality filters and validated sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' Example: strOrderBy "[fldConfigKey] ASC, fldConfigValue" passes validation and is
            ' appended unchanged after the WHERE clause.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    ''' <summary>
    ''' LIKE-capable filtered table on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Value type per parameter chooses LIKE or "=", exactly as in the self-managed
                ' LIKE overloads.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    ''' <summary>
    ''' LIKE filters and validated sort on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' The ORDER BY text inserted is the caller's original string, which ValidateOrderBy
            ' returns unchanged after checking it.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function

    ''' <summary>
    ''' Key lookup returned as a table through the caller's connection; an absent key gives an empty
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Key lookup with validated sort through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function

    ''' <summary>
    ''' Every row returned in a DataSet table named "CONFIG", read through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.data.SqlClient.SqlConnection) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    ' Naming the table in Fill lets callers use result.Tables("CONFIG") rather
                    ' than the default name "Table".
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' DataSet of every row, ordered by the validated sort, through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Equality-filtered DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Each parameter's name must start with '@'; the check above throws otherwise,
                ' before any SQL runs.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' Equality filters and validated sort, returned as a DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' Sort validation comes after filter building, so a bad parameter name is reported
            ' ahead of a bad sort.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE-capable filtered DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' String-valued parameters use LIKE; for a literal % or _ in a searched string the
                ' caller must bracket-escape it, since the value is used as a pattern.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE filters plus validated sort, returned as a DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function

    ''' <summary>
    ''' Key lookup returned as a DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Key lookup with validated sort, returned as a DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function

    ''' <summary>
    ''' Record for one key as a DataSet through the caller's connection; same content as
    ''' GetDataSet(connection, key).
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Equality-filtered record lookup as a DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE-capable record lookup as a DataSet through the caller's connection.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' Returns the first row of the whole table inside the caller's transaction, so rows the
    ''' transaction has written but not committed are visible here; Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            ' If scConnection has a pending local transaction, SqlCommand refuses to execute
            ' unless its Transaction is that transaction, which is why stTransaction is passed to
            ' the command.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        ' The connection of an active transaction is open, so Fill leaves it open
                        ' when it finishes.
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function
        
    ''' <summary>
    ''' First row matching the equality filters, read inside the caller's transaction; Nothing when
    ''' nothing matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Example: "@fldConfigKey" = "Theme" produces "[fldConfigKey] = @fldConfigKey".
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function
    
    ''' <summary>
    ''' LIKE-capable first-row lookup inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' String values get LIKE, other values "=", as in every LIKE overload.
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function

    ''' <summary>
    ''' Key lookup inside the caller's transaction, returning the first matching row or Nothing;
    ''' useful for reading back a row inserted earlier in the same transaction.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String) As System.Data.DataRow
        Dim drSingle As System.Data.DataRow = Nothing
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' AddWithValue infers NVarChar; a Nothing key makes the command fail, which leaves
                ' the transaction for the caller to handle.
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtDataTable As New System.Data.DataTable("CONFIG")
                        sdaAdapter.Fill(dtDataTable)
                        If dtDataTable.Rows.Count > 0 Then
                            drSingle = dtDataTable.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return drSingle
    End Function

    ''' <summary>
    ''' Every row as a new "CONFIG" table, read inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Every row sorted by the validated strOrderBy, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            ' An invalid sort throws here, before the command is created, so no statement is sent
            ' under the transaction.
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Equality-filtered table inside the caller's transaction; an empty parameter array returns
    ''' all rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Column names come from the parameter names with '@' removed, so they must match
                ' CONFIG's columns.
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    ''' <summary>
    ''' Equality filters and validated sort inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            ' Example: strOrderBy "fldConfigValue DESC" is appended as " ORDER BY fldConfigValue
            ' DESC" after any WHERE clause.
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    ''' <summary>
    ''' LIKE-capable filtered table inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                ' Type of the parameter's Value, not its declared SqlDbType, picks LIKE or "=".
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    
    ''' <summary>
    ''' LIKE filters and validated sort inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function

    ''' <summary>
    ''' Key lookup returned as a table inside the caller's transaction; an absent key gives an empty
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function
    ''' <summary>
    ''' Key lookup with validated sort inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String) As System.Data.DataTable
        Dim dtDataTable As System.Data.DataTable
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dtDataTable = New System.Data.DataTable("CONFIG")
                    sdaAdapter.Fill(dtDataTable)
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dtDataTable
    End Function

    ''' <summary>
    ''' Every row in a DataSet table named "CONFIG", read inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' DataSet of every row ordered by the validated sort, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] ORDER BY " & ValidateOrderBy(strOrderBy)

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Equality-filtered DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                ' Filters are joined with AND, so a row must satisfy every parameter to be
                ' returned.
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' Equality filters and validated sort as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE-capable filtered DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE filters and validated sort as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
        ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If
            strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function

    ''' <summary>
    ''' Key lookup as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function

    ''' <summary>
    ''' Record for one key as a DataSet inside the caller's transaction; same content as
    ''' GetDataSet(connection, transaction, key).
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        
        Try
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    ''' <summary>
    ''' Equality-filtered record lookup as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' LIKE-capable record lookup as a DataSet inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As System.Data.DataSet
        Dim dsDataSet As System.Data.DataSet
        Dim strSQL As String
        Dim lstWhere As New System.Collections.Generic.List(Of String)
        
        Try
            ' Build list of filters from parameters
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [CONFIG]"
            For Each spCurrent As SqlClient.SqlParameter In aspParams
                If Not spCurrent.ParameterName.StartsWith("@") Then
                    Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                End If
                If TypeOf spCurrent.Value Is String Then
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                Else
                    lstWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                End If
            Next
            If lstWhere.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)
                
                Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    dsDataSet = New System.Data.DataSet()
                    sdaAdapter.Fill(dsDataSet, "CONFIG")
                End Using
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
        End Try
        Return dsDataSet
    End Function
    
    ''' <summary>
    ''' Deletes the rows whose key equals strfldConfigKey on a self-managed connection; the
    ''' deleted-row count is discarded, so an unknown key is not an error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal strfldConfigKey As String)
        Dim strSQL As String
        
        Try
            strSQL = "DELETE FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"
            
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()
                
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' AddWithValue sends the key as NVarChar; a Nothing key leaves the parameter
                    ' unsupplied and the delete fails, so it can never match NULL keys.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Deletes by key on the caller's connection, which must already be open because
    ''' ExecuteNonQuery does not open it.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal strfldConfigKey As String)
        Dim strSQL As String
        
        Try
            strSQL = "DELETE FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"
            
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub
    
    ''' <summary>
    ''' Deletes by key inside the caller's transaction; the row is gone for good only when the
    ''' caller commits.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As System.data.SqlClient.SqlConnection, _
        ByVal stTransaction As System.data.SqlClient.SqlTransaction, _
        ByVal strfldConfigKey As String)
        Dim strSQL As String
        
        Try
            strSQL = "DELETE FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"
            
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                scCommand.ExecuteNonQuery()
            End Using
        Catch thrd As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New System.ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns fldConfigValue for one key as a string, or "" when no row has that key. If several
    ''' rows share the key, the loop keeps overwriting strVal, so the last row read wins. This
    ''' method has no Try block, so its exceptions reach the caller unwrapped, and a NULL
    ''' fldConfigValue makes CStr throw InvalidCastException.
    ''' </summary>
    Friend Shared Function GetValue(ByVal strKey As String) As String
        ' The empty-string start value is what the caller receives when the query returns no rows.
        Dim strVal As String = ""
        Dim strSQLString As String = "SELECT fldConfigValue FROM CONFIG WHERE (fldConfigKey = @fldConfigKey)"
        
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            ' The command is created before Open; it only needs the connection at execution time.
            Dim scCommand As New SqlClient.SqlCommand(strSQLString, scConnection)

            scConnection.Open()
            ' AddWithValue infers NVarChar from strKey; a Nothing key leaves the parameter without
            ' a value and ExecuteReader fails.
            scCommand.Parameters.AddWithValue("@fldConfigKey", strKey)
            ' The reader needs the connection open, which Open above guarantees.
            Dim drResults As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            While drResults.Read()
                ' Column 0 is fldConfigValue, the only column selected.
                strVal = CStr(drResults(0))
            End While
            ' The reader is closed before the connection; the End Using would dispose the
            ' connection in any case.
            drResults.Close()
            scConnection.Close()
        End Using

        Return strVal
    End Function

    ' Accepts only the table's columns, each optionally followed by ASC or DESC
    Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
        ' Holds the whitespace-separated words of one comma-separated sort term, e.g.
        ' {"fldConfigKey", "DESC"}.
        Dim astrTerms() As String

        ' Nothing, "" and all-space input are rejected before splitting, so a bare "ORDER BY " is
        ' never produced.
        If strOrderBy Is Nothing OrElse strOrderBy.Trim().Length = 0 Then
            Throw New System.ApplicationException("Sort order is empty.")
        End If
        ' Each comma starts a new term. Example: "fldConfigKey DESC,fldConfigValue" yields
        ' "fldConfigKey DESC" and "fldConfigValue"; a trailing comma yields an empty last term,
        ' which fails the count check below.
        For Each strPart As String In strOrderBy.Split(","c)
            ' Only the space character separates words, and RemoveEmptyEntries merges repeated
            ' spaces; a tab is not a separator, so "fldConfigKey<tab>DESC" is one word and fails
            ' the column check.
            astrTerms = strPart.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' A term must be a column alone or a column plus one direction word: zero words (an
            ' empty term) or three or more words are rejected.
            If astrTerms.Length < 1 OrElse astrTerms.Length > 2 Then
                Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            ' ToUpperInvariant makes the comparison independent of case and of the current
            ' culture, so "FldConfigKey" passes.
            Select Case astrTerms(0).ToUpperInvariant()
                ' Both bare and bracketed forms of the two column names are accepted; the empty
                ' Case body means accepted terms simply continue to the direction check.
                Case "FLDCONFIGKEY", "[FLDCONFIGKEY]", "FLDCONFIGVALUE", "[FLDCONFIGVALUE]"
                Case Else
                    Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
            End Select
            ' A second word must be ASC or DESC in any case; for example "fldConfigValue desc"
            ' passes and "fldConfigValue DOWN" throws.
            If astrTerms.Length = 2 AndAlso astrTerms(1).ToUpperInvariant() <> "ASC" AndAlso astrTerms(1).ToUpperInvariant() <> "DESC" Then
                Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' Returns the caller's string unchanged rather than a rebuilt one, so the spacing and
        ' casing the caller used appear in the final SQL.
        Return strOrderBy
    End Function
#End Region

#Region " typDataTable Typed Data Table / Row / RowChangeEvent Argument Class Definitions "

    ' Create a DataRow class for the table's rows.
    Friend Class clsDrCONFIG
        Inherits System.Data.DataRow

#Region " Class Member Declarations "
        ''' <summary>
        ''' Cached typed reference to the owning table, used to reach its column objects without
        ''' casting on every property access.
        ''' </summary>
        Private m_dtCONFIG As clsDtCONFIG
#End Region

        ''' <summary>
        ''' clsDtCONFIG.NewRowFromBuilder constructs this row, so by the time the base constructor
        ''' returns, Me.Table is a clsDtCONFIG and the cast succeeds.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtCONFIG = CType(Me.Table, clsDtCONFIG)
        End Sub

        ''' <summary>
        ''' No DBNull handling is needed for the key because clsDtCONFIG.InitClass marks that column
        ''' AllowDBNull = False.
        ''' </summary>
        Public Property fldConfigKey() As String
            Get
                Return CType(Me(Me.m_dtCONFIG.fldConfigKeyColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtCONFIG.fldConfigKeyColumn) = Value
            End Set
        End Property
        ''' <summary>
        ''' The value column allows DBNull, so reading it can fail; call IsfldConfigValueNull first
        ''' when the value may be missing.
        ''' </summary>
        Public Property fldConfigValue() As String
            Get
                Try
                    ' CType of DBNull to String throws InvalidCastException, which the handler
                    ' below turns into the StrongTypingException that typed rows use for null
                    ' columns.
                    Return CType(Me(Me.m_dtCONFIG.fldConfigValueColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldConfigValue' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtCONFIG.fldConfigValueColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' IsNull checks the current version of the value column, so it reflects an unsaved
        ''' SetfldConfigValueNull call.
        ''' </summary>
        Public Function IsfldConfigValueNull() As Boolean
            Return Me.IsNull(Me.m_dtCONFIG.fldConfigValueColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value; storing it marks the column null so the getter above
        ''' throws until a string is assigned.
        ''' </summary>
        Public Sub SetfldConfigValueNull()
            Me(Me.m_dtCONFIG.fldConfigValueColumn) = System.Convert.DBNull
        End Sub

    End Class

    ' Create a DataTable class with the needed columns.
    Friend Class clsDtCONFIG
        Inherits System.Data.TypedTableBase(Of clsDrCONFIG)

#Region " Class Member Declarations "
        ''' <summary>
        ''' Cached column objects, filled by InitClass for new tables and re-bound by InitVars after
        ''' cloning or deserialization.
        ''' </summary>
        Private m_dcfldConfigKey As System.Data.DataColumn
        Private m_dcfldConfigValue As System.Data.DataColumn
#End Region

        ''' <summary>
        ''' Typed versions of the DataTable row events, raised from the On... overrides below with a
        ''' typed row in the arguments.
        ''' </summary>
        Public Event CONFIGRowChanging As CONFIGRowChangeEventHandler
        Public Event CONFIGRowChanged As CONFIGRowChangeEventHandler
        Public Event CONFIGRowDeleting As CONFIGRowChangeEventHandler
        Public Event CONFIGRowDeleted As CONFIGRowChangeEventHandler

        ''' <summary>
        ''' Handler signature shared by all four typed events.
        ''' </summary>
        Public Delegate Sub CONFIGRowChangeEventHandler(ByVal sender As Object, _
            ByVal e As clsDtCONFIGRowChangeEventArgs)

        ''' <summary>
        ''' Builds an empty table named "CONFIG" with both columns; BeginInit and EndInit bracket
        ''' the column setup so the table treats it as initialization.
        ''' </summary>
        Public Sub New()
            MyBase.new()
            MyBase.TableName = "CONFIG"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies naming, case-sensitivity, locale, namespace, prefix and capacity settings from an
        ''' existing table but adds no columns. table.DataSet is read, so the source table must
        ''' belong to a DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.new()
            MyBase.TableName = table.TableName
            ' Settings are copied only where the source table overrides its DataSet's value;
            ' otherwise this table keeps its own default.
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                MyBase.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                MyBase.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                MyBase.Namespace = table.Namespace
            End If
            MyBase.Prefix = table.Prefix
            MyBase.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Deserialization restores the columns in the base constructor; InitVars then re-points
        ''' the cached column fields at them by name.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Returns the cached column, which is Nothing if neither InitClass nor InitVars has run,
        ''' as after the copy constructor above.
        ''' </summary>
        Public ReadOnly Property fldConfigKeyColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldConfigKey
            End Get
        End Property

        Public ReadOnly Property fldConfigValueColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldConfigValue
            End Get
        End Property

        ''' <summary>
        ''' Number of rows in the table, including rows marked deleted but not yet accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return MyBase.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast holds because NewRowFromBuilder makes every row of this table a clsDrCONFIG; an
        ''' out-of-range index throws from Rows.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrCONFIG
            Get
                Return CType(Me.Rows(index), clsDrCONFIG)
            End Get
        End Property

        ''' <summary>
        ''' Adds a row created by this table; a row from another table or one already added makes
        ''' Rows.Add throw.
        ''' </summary>
        Public Overloads Sub AddCONFIGRow(ByVal row As clsDrCONFIG)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Creates, fills and adds a row in one step and returns it. Example: AddCONFIGRow("Theme",
        ''' "dark") adds a row with fldConfigKey "Theme" and fldConfigValue "dark".
        ''' </summary>
        Public Overloads Function AddCONFIGRow(ByVal fldConfigKey As String, _
            ByVal fldConfigValue As String) As clsDrCONFIG
            Dim drRow As clsDrCONFIG = CType(Me.NewRow(), clsDrCONFIG)
            ' The array order must match the column order set in InitClass: key first, then value.
            drRow.ItemArray = New Object() {fldConfigKey, fldConfigValue}
            ' Rows.Add enforces the key column's AllowDBNull = False, so a row without a key is
            ' rejected here.
            Me.Rows.Add(drRow)
            Return drRow
        End Function

        ''' <summary>
        ''' The base Clone builds the copy through CreateInstance; InitVars then re-binds the copy's
        ''' cached columns so its properties refer to the copy's columns, not this table's.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim DTableCopy As clsDtCONFIG = CType(MyBase.Clone(), clsDtCONFIG)
            DTableCopy.InitVars()
            Return DTableCopy
        End Function

        ''' <summary>
        ''' Lets base DataTable operations such as Clone create a clsDtCONFIG instead of a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtCONFIG()
        End Function

        ''' <summary>
        ''' Looks up the columns by name; a name missing from the table leaves the field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldConfigKey = MyBase.Columns("fldConfigKey")
            Me.m_dcfldConfigValue = MyBase.Columns("fldConfigValue")
        End Sub

        ''' <summary>
        ''' Defines the schema: fldConfigKey required, fldConfigValue optional, both String and
        ''' mapped as XML elements.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldConfigKey = New System.Data.DataColumn("fldConfigKey", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldConfigKey.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldConfigKey)
            Me.m_dcfldConfigValue = New System.Data.DataColumn("fldConfigValue", GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldConfigValue.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldConfigValue)
        End Sub

        ''' <summary>
        ''' Returns a detached typed row; it joins the table only when passed to AddCONFIGRow or
        ''' Rows.Add.
        ''' </summary>
        Public Function NewCONFIGRow() As clsDrCONFIG
            Return CType(Me.NewRow(), clsDrCONFIG)
        End Function

        ''' <summary>
        ''' Every row creation in this table goes through here, which is what makes the CType casts
        ''' to clsDrCONFIG elsewhere valid.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrCONFIG(builder)
        End Function

        ''' <summary>
        ''' Reports the row type to the base class so it can size and create typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrCONFIG)
        End Function

        ''' <summary>
        ''' The base handler runs first so the standard RowChanged event fires before the typed one.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' Checking the compiler-generated backing field skips building an event-args object
            ' when nobody is listening.
            If (Not Me.CONFIGRowChangedEvent Is Nothing) Then
                RaiseEvent CONFIGRowChanged(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before a change is applied; the standard RowChanging event is raised first by the
        ''' base call.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not Me.CONFIGRowChangingEvent Is Nothing) Then
                RaiseEvent CONFIGRowChanging(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised after a row is deleted; the row passed along is marked deleted, so reading its
        ''' current values throws.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not Me.CONFIGRowDeletedEvent Is Nothing) Then
                RaiseEvent CONFIGRowDeleted(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before deletion, while the row's values can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not Me.CONFIGRowDeletingEvent Is Nothing) Then
                RaiseEvent CONFIGRowDeleting(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and detaches it at once, unlike Delete, which only marks it
        ''' for later removal.
        ''' </summary>
        Public Sub RemoveCONFIGRow(ByVal row As clsDrCONFIG)
            Me.Rows.Remove(row)
        End Sub

    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction for the four typed row events; both are set once
    ''' in the constructor.
    ''' </summary>
    Friend Class clsDtCONFIGRowChangeEventArgs
        Inherits System.EventArgs

#Region " Class Member Declarations "
        ''' <summary>
        ''' Stored as the typed row so handlers need no cast.
        ''' </summary>
        Private eventRow As clsDrCONFIG
        Private eventAction As System.Data.DataRowAction
#End Region

        ''' <summary>
        ''' Captures the row and the action that triggered the event, e.g. DataRowAction.Add for a
        ''' newly added row.
        ''' </summary>
        Public Sub New(ByVal row As clsDrCONFIG, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' The row the event refers to.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrCONFIG
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' What happened to the row, such as Add, Change or Delete.
        ''' </summary>
        Public ReadOnly Property Action() As System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

#End Region

End Class
