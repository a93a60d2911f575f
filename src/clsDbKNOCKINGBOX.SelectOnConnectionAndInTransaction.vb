' Reads rows of the KNOCKINGBOX table through a caller-supplied SqlConnection and returns them as
' a DataSet, a DataTable or a single DataRow. Every query selects the same 14 columns. Filters
' come either from one Long key on fldKnockingBoxID or from SqlParameter objects whose names
' double as column names and are joined with AND. The DataRow and DataTable readers take a
' SqlTransaction and attach it to the command, so they can run on a connection that already has an
' open local transaction. The DataSet readers pass no transaction, so SqlClient rejects them on
' such a connection.
Imports System.Data.SqlClient
Imports System.Threading

Partial Friend NotInheritable Class clsDbKNOCKINGBOX

#Region "Selecting"

    ''' <summary>
    ''' Fills a DataSet with the rows matching every parameter by equality, sorted by strOrderBy.
    ''' With no parameters it returns the whole table in that order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            ' Runs inside the Try before any SQL is built, so an exception from the check is
            ' wrapped by the Catch below like any other failure and no query is sent.
            CheckOrderByClause(strOrderBy)
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            ' Only the WHERE and ORDER BY text is appended to this base query, so the column list
            ' stays the same whatever the filter.
            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                ' Column names are taken from parameter names, so a missing '@' is refused here.
                ' That ApplicationException is itself caught below and rewrapped, giving a message
                ' such as "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table
                ' "KNOCKINGBOX": Parameter name missing leading '@'. Parameter:
                ' fldKnockingBoxSex".
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                ' Trim strips '@' from both ends of the name, so "@fldKnockingBoxEarTag" yields
                ' "[fldKnockingBoxEarTag] = @fldKnockingBoxEarTag". Only the name enters the SQL
                ' text; the value travels as a parameter.
                aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
            Next
            If (aryWhere.Count > 0) Then
                ' Two parameters produce "WHERE [a] = @a AND [b] = @b". When the array is empty
                ' nothing is added and every row is selected.
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If
            ' strOrderBy is appended verbatim after the check above, so it must be a complete
            ' ORDER BY list such as "[fldKnockingBoxDateTime] DESC".
            strSQL &= " ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' The caller's SqlParameter objects themselves are added, not copies. A
                ' SqlParameter can belong to only one parameter collection, so each call needs
                ' parameter objects that have not been added to another command.
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetDataSetSort = New DataSet
                    ' Fill creates or fills a table named KNOCKINGBOX in the new DataSet. It opens
                    ' and closes the connection itself if the connection is closed, and leaves an
                    ' open one open.
                    adAdapter.Fill(GetDataSetSort, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            ' A thread abort is rethrown unchanged so that it is not hidden inside the
            ' ApplicationException wrapper below.
            Throw
        Catch ex As Exception
            ' Any other failure, including SQL errors and a bad ORDER BY, becomes one
            ' ApplicationException that keeps the original as InnerException.
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Same filter building as the sorted equality reader, except that string values are matched
    ''' with LIKE. No ORDER BY is added, so row order is whatever the server returns.
    ''' </summary>
    Friend Shared Function GetDataSetLike( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                ' The test is on the runtime type of Value, not on the column's SQL type. A
                ' parameter whose Value is Nothing or DBNull falls to the equality branch.
                If (TypeOf (spThisParam.Value) Is String) Then
                    ' LIKE adds no wildcards of its own: a value of "982%" matches tags starting
                    ' with 982, while "982" without '%' behaves like equality.
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThisParam.ParameterName)
                Else
                    ' Numbers, dates, booleans and other non-string values keep exact equality, so
                    ' one call can mix pattern and exact filters.
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
                End If
            Next
            If (aryWhere.Count > 0) Then
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' As in the other parameter-array readers, the same parameter objects whose names
                ' formed the WHERE text are bound here, so names and placeholders always agree.
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetDataSetLike = New DataSet
                    adAdapter.Fill(GetDataSetLike, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Combines the LIKE rule for string values with a caller-supplied sort. The check of
    ''' strOrderBy happens first, so an invalid sort fails before any filter is built.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            CheckOrderByClause(strOrderBy)
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                If (TypeOf (spThisParam.Value) Is String) Then
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThisParam.ParameterName)
                Else
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
                End If
            Next
            If (aryWhere.Count > 0) Then
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If
            ' ORDER BY is appended after the optional WHERE, giving for example "... WHERE
            ' [fldKnockingBoxNotes] LIKE @fldKnockingBoxNotes ORDER BY [fldKnockingBoxID]".
            strSQL &= " ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetDataSetLikeSort = New DataSet
                    adAdapter.Fill(GetDataSetLikeSort, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks up rows by fldKnockingBoxID alone. The table in the returned DataSet is empty, but
    ''' present, when no row has that key.
    ''' </summary>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldKnockingBoxID As Long) As DataSet
        Try
            Dim strSQL As String

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                ' AddWithValue infers the SQL type from the Long, so the key is sent as bigint.
                ' Changing the argument type would change the inferred parameter type.
                cmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetDataSet = New DataSet
                    adAdapter.Fill(GetDataSet, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Key lookup as above with strOrderBy appended. The ORDER BY only matters if more than one row
    ''' shares the key.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldKnockingBoxID As Long) As DataSet
        Try
            CheckOrderByClause(strOrderBy)
            Dim strSQL As String

            ' Here the sort text is concatenated straight into the fixed query, relying on
            ' CheckOrderByClause having run first.
            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetDataSetSort = New DataSet
                    adAdapter.Fill(GetDataSetSort, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet by key. Only the method name in the error message differs.
    ''' </summary>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldKnockingBoxID As Long) As DataSet
        Try
            Dim strSQL As String

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetRecord = New DataSet
                    adAdapter.Fill(GetRecord, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetRecord: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Equality filter from a parameter array, returned as a DataSet. It matches the unsorted
    ''' equality reader in behaviour; with no parameters it reads the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                ' Every parameter adds one AND-joined equality test, so duplicate names give a
                ' repeated condition and a duplicate parameter name when the command runs.
                aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
            Next
            If (aryWhere.Count > 0) Then
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetRecord = New DataSet
                    adAdapter.Fill(GetRecord, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetRecord: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' LIKE-for-strings variant of GetRecord, with no sort and no transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Try
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                ' Same type-driven choice as the other Like readers. Wrapping a string as an
                ' Object does not change its runtime type, so it still takes the LIKE branch.
                If (TypeOf (spThisParam.Value) Is String) Then
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThisParam.ParameterName)
                Else
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
                End If
            Next
            If (aryWhere.Count > 0) Then
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection)
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    GetRecordLike = New DataSet
                    adAdapter.Fill(GetRecordLike, "KNOCKINGBOX")
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetRecord: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row of the unfiltered table, or Nothing when the table is empty. With no
    ''' ORDER BY, SQL Server does not promise which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataRow
        Dim drReturn As DataRow = Nothing
        Try
            Dim strSQL As String

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            ' Passing stTransaction enlists the command. SqlClient requires this when the
            ' connection has a pending local transaction, and the transaction must belong to
            ' scConnection.
            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    Using tbTemp As New DataTable("KNOCKINGBOX")
                        ' Only the first row is kept, but Fill still reads every row of the result
                        ' into tbTemp.
                        adAdapter.Fill(tbTemp)
                        If (tbTemp.Rows.Count > 0) Then
                            ' The row is not copied: it remains a member of tbTemp, so its Table
                            ' property refers to that table after the Using block ends.
                            drReturn = tbTemp.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
        ' Reached only when no exception was thrown. Nothing here means the query ran and matched
        ' no rows, not that it failed.
        Return drReturn
    End Function

    ''' <summary>
    ''' Transaction-aware, single-row form of the equality filter. With no parameters it behaves
    ''' like the two-argument overload and returns the first row of the whole table.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As DataRow
        Dim drReturn As DataRow = Nothing
        Try
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                ' Same name-to-column mapping as the DataSet readers: "@fldKnockingBoxProcessed"
                ' becomes the condition "[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed".
                aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
            Next
            If (aryWhere.Count > 0) Then
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    Using tbTemp As New DataTable("KNOCKINGBOX")
                        adAdapter.Fill(tbTemp)
                        If (tbTemp.Rows.Count > 0) Then
                            drReturn = tbTemp.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
        Return drReturn
    End Function

    ''' <summary>
    ''' Single-row LIKE reader inside a transaction. When a pattern matches several rows, only the
    ''' first one returned is kept, in no set order.
    ''' </summary>
    Friend Shared Function GetDataRowLike( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As DataRow
        Dim drReturn As DataRow = Nothing
        Try
            Dim strSQL As String
            Dim spThisParam As SqlParameter
            Dim aryWhere As New List(Of String)

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            For Each spThisParam In aspParams
                If (spThisParam.ParameterName.StartsWith("@") = False) Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThisParam.ParameterName)
                End If
                ' Strings become LIKE patterns and other values exact matches, as in
                ' GetDataSetLike, so '%' and '_' inside a string value act as wildcards.
                If (TypeOf (spThisParam.Value) Is String) Then
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThisParam.ParameterName)
                Else
                    aryWhere.Add("[" & spThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThisParam.ParameterName)
                End If
            Next
            If (aryWhere.Count > 0) Then
                strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
            End If

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                cmCommand.Parameters.AddRange(aspParams)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    Using tbTemp As New DataTable("KNOCKINGBOX")
                        adAdapter.Fill(tbTemp)
                        If (tbTemp.Rows.Count > 0) Then
                            drReturn = tbTemp.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
        Return drReturn
    End Function

    ''' <summary>
    ''' Looks up a row by fldKnockingBoxID inside the caller's transaction. It returns Nothing when
    ''' the key is absent.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal lngfldKnockingBoxID As Long) As DataRow
        Dim drReturn As DataRow = Nothing
        Try
            Dim strSQL As String

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The key is bound as a bigint parameter rather than written into the SQL text, so
                ' the command text is the same for every key.
                cmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    Using tbTemp As New DataTable("KNOCKINGBOX")
                        adAdapter.Fill(tbTemp)
                        ' When several rows share the key, the first one returned is kept and the
                        ' rest are dropped.
                        If (tbTemp.Rows.Count > 0) Then
                            drReturn = tbTemp.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
        Return drReturn
    End Function

    ''' <summary>
    ''' Reads the whole table, unfiltered and unsorted, into a standalone DataTable inside the
    ''' caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction) As DataTable
        Dim dtReturn As DataTable
        Try
            Dim strSQL As String

            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    ' The table is created inside the adapter's Using block but is not disposed
                    ' there, so it outlives the command and adapter and belongs to the caller.
                    dtReturn = New DataTable("KNOCKINGBOX")
                    adAdapter.Fill(dtReturn)
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
        Return dtReturn
    End Function

    ''' <summary>
    ''' Whole-table read inside a transaction, ordered by the caller's sort text once
    ''' CheckOrderByClause has accepted it.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction) As DataTable
        Dim dtReturn As DataTable
        Try
            CheckOrderByClause(strOrderBy)
            Dim strSQL As String

            ' No WHERE clause is ever built here, so strOrderBy directly follows the table name.
            strSQL = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] ORDER BY " & strOrderBy

            Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using adAdapter As New SqlDataAdapter(cmCommand)
                    dtReturn = New DataTable("KNOCKINGBOX")
                    adAdapter.Fill(dtReturn)
                End Using
            End Using
        Catch thr As ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException( _
                        "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & _
                        "KNOCKINGBOX" & """: " & ex.Message, ex)
        End Try
        Return dtReturn
    End Function

#End Region

End Class
