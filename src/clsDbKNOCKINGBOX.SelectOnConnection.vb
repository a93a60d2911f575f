Partial Friend NotInheritable Class clsDbKNOCKINGBOX

#Region " GetDataRow functions "

	''' <summary>
	''' Takes no filter and no ORDER BY, so the row returned is whichever one SQL Server sends
	''' first, and that is not a fixed record.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As DataRow

		' returns a datarow object containing the requested record,
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query.

		' this function will return the first record it finds.

		Dim drReturn As DataRow = Nothing			' return value

		Try

			' Every query in this class lists the same fourteen columns in the same order, so
			' rows, tables and data sets from any overload share one schema.
			Dim strSQL As String = "" _
			 & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			 & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			 & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			 & " [RFIDRightHook], [RFIDLeftHook]" _
			 & " FROM [KNOCKINGBOX]"

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)
					Using dtblReturn As New DataTable("KNOCKINGBOX")

						' Fill opens the connection if it is closed and closes it again
						' afterwards; a connection that is already open is left open.
						adSelect.Fill(dtblReturn)

						' An empty result leaves drReturn as Nothing, so callers must check for
						' Nothing before reading fields.
						If dtblReturn.Rows.Count > 0 Then
							' The row is still reachable after the Using block ends, because
							' disposing a DataTable does not clear its rows.
							drReturn = dtblReturn.Rows(0)
						End If

					End Using
				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			' Rethrown unchanged so that an aborting thread is not reported as a data error; the
			' general handler below would otherwise wrap it.
			Throw

		Catch ex As Exception
			' The original exception is kept as InnerException, and its message is repeated here
			' with the table name.
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

		Return drReturn

	End Function

	''' <summary>
	''' Each parameter name, minus its '@', is used as the column name, so names must match columns
	''' exactly.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As DataRow

		' returns a datarow object containing the requested record,
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide.

		' this function will return the first record it finds.

		Dim drReturn As DataRow = Nothing			' return value

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				' The leading '@' is required because the same name is used both as the SQL
				' placeholder and, trimmed, as the column.
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' For example, "@fldKnockingBoxEarTag" becomes "[fldKnockingBoxEarTag] =
				' @fldKnockingBoxEarTag". Trim removes every leading and trailing '@'.
				lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			' With no parameters no WHERE clause is added, so every row qualifies and the first
			' one returned is taken.
			If lstrParams.Count > 0 Then
				' Conditions are joined with AND, so a row must match every parameter. Two
				' parameters give "WHERE [a] = @a AND [b] = @b".
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				' Parameters are attached only after the SQL text is complete. A SqlParameter
				' cannot belong to two commands' collections at once, so pass new parameter
				' objects on each call.
				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)
					Using dtblReturn As New DataTable("KNOCKINGBOX")

						adSelect.Fill(dtblReturn)

						If dtblReturn.Rows.Count > 0 Then
							drReturn = dtblReturn.Rows(0)
						End If

					End Using
				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

		Return drReturn

	End Function

	''' <summary>
	''' Works like the filtered GetDataRow, except that string values are compared with LIKE.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As DataRow

		' returns a datarow object containing the requested record,
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide; string values are matched with LIKE.

		' this function will return the first record it finds.

		Dim drReturn As DataRow = Nothing			' return value

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				' The choice depends on the runtime type of Value, so a DBNull or numeric value is
				' always compared with '='.
				If TypeOf spParam.Value Is String Then
					' Wildcards such as '%' must be in the caller's value; without them LIKE
					' matches much as equality does.
					lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrParams.Count > 0 Then
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)
					Using dtblReturn As New DataTable("KNOCKINGBOX")

						adSelect.Fill(dtblReturn)

						If dtblReturn.Rows.Count > 0 Then
							drReturn = dtblReturn.Rows(0)
						End If

					End Using
				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

		Return drReturn

	End Function

	''' <summary>
	''' Looks up a single record by its ID.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
		 ByVal lngfldKnockingBoxID As Long) _
	 As DataRow

		' returns a datarow object containing the record that matches the provided parameters,
		' as returned by a "SELECT * FROM [KNOCKINGBOX] WHERE ..." SQL query.

		' this function will return the first record it finds.

		Dim drReturn As DataRow = Nothing			' return value

		Try

			Dim strSQL As String = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE" _
			   & " [fldKnockingBoxID] = @fldKnockingBoxID"

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				' A Long value is sent as a bigint parameter.
				cmdSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)
					Using dtblReturn As New DataTable("KNOCKINGBOX")

						adSelect.Fill(dtblReturn)

						If dtblReturn.Rows.Count > 0 Then
							drReturn = dtblReturn.Rows(0)
						End If

					End Using
				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataRow: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

		Return drReturn

	End Function

#End Region

#Region " GetDataTable functions "

	''' <summary>
	''' Returns an empty table with the full column set when the table has no rows.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As DataTable

		' returns a datatable object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query.

		Try

			Dim strSQL As String = "" _
			 & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			 & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			 & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			 & " [RFIDRightHook], [RFIDLeftHook]" _
			 & " FROM [KNOCKINGBOX]"

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					' The function name is used as the return variable. If Fill fails, the error
					' is rethrown, so no half-filled table is returned.
					GetDataTable = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTable)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' The ORDER BY text is joined into the SQL rather than parameterised, because a parameter
	''' cannot stand for a column name.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
	 ByVal scConnection As SqlClient.SqlConnection) As DataTable

		' returns a datatable object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query
		' sorted using the supplied ORDER BY clause.

		Try

			' The check runs before the clause is placed in the SQL, so text containing any other
			' character never reaches the server.
			CheckOrderByClause(strOrderBy)

			Dim strSQL As String = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]" _
			   & " ORDER BY " & strOrderBy

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTableSort = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTableSort)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' Uses the same '@'-name-to-column rule and AND joining as the filtered GetDataRow.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection,
		 ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As DataTable

		' returns a datatable object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide.

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrParams.Count > 0 Then
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTable = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTable)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' The WHERE clause is built first and ORDER BY is appended after it, because SQL Server
	''' requires that order.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection,
		 ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As DataTable

		' returns a datatable object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide, and sorted using the supplied ORDER BY clause.

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrParams.Count > 0 Then
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			' The check comes after the parameters are validated, so a bad parameter name is
			' reported before a bad ORDER BY.
			CheckOrderByClause(strOrderBy)

			strSQL &= " ORDER BY " & strOrderBy

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTableSort = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTableSort)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' String-valued parameters are matched with LIKE and all others with '='.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As DataTable

		' returns a datatable object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide.

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				If TypeOf spParam.Value Is String Then
					lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrParams.Count > 0 Then
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTableLike = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTableLike)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with the checked ORDER BY used by
	''' GetDataTableSort.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As DataTable

		' returns a datatable object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide, and sorted using the supplied ORDER BY clause.

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				If TypeOf spParam.Value Is String Then
					lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrParams.Count > 0 Then
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			CheckOrderByClause(strOrderBy)

			strSQL &= " ORDER BY " & strOrderBy

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTableLikeSort = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTableLikeSort)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' The result holds either no rows or the rows with this ID.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
		 ByVal lngfldKnockingBoxID As Long) _
	 As DataTable

		' returns a datatable object containing only records that match the provided parameters
		' from the table, as returned by a "SELECT * FROM [KNOCKINGBOX] WHERE ..."
		' SQL query. Note that the output is not guaranteed to be in any
		' specific order.

		Try

			Dim strSQL As String = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE" _
			   & " [fldKnockingBoxID] = @fldKnockingBoxID"

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTable = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTable)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
		 ByVal lngfldKnockingBoxID As Long) _
	 As DataTable

		' returns a datatable object containing only records that match the provided parameters
		' from the table, as returned by a "SELECT * FROM [KNOCKINGBOX] WHERE ..."
		' SQL query and sorted with the provided ORDER BY clause.

		Try

			' The check runs before the SQL is built, as it does in the other sorted overloads.
			CheckOrderByClause(strOrderBy)

			Dim strSQL As String = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX] WHERE" _
			   & " [fldKnockingBoxID] = @fldKnockingBoxID ORDER BY " & strOrderBy
			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataTableSort = New DataTable("KNOCKINGBOX")

					adSelect.Fill(GetDataTableSort)

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataTable: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

#End Region

#Region " GetDataSet functions "

	''' <summary>
	''' The DataSet holds a single table named "KNOCKINGBOX".
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As DataSet

		' returns a dataset object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query.

		Try

			Dim strSQL As String = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataSet = New DataSet

					' Callers look up the filled table by this name, as in
					' ds.Tables("KNOCKINGBOX").
					adSelect.Fill(GetDataSet, "KNOCKINGBOX")

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As DataSet

		' returns a dataset object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query, sorted
		' using the supplied ORDER BY clause.

		Try

			' The check runs before the ORDER BY text is placed in the SQL.
			CheckOrderByClause(strOrderBy)

			Dim strSQL As String = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]" _
			   & " ORDER BY " & strOrderBy

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataSetSort = New DataSet

					adSelect.Fill(GetDataSetSort, "KNOCKINGBOX")

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

	''' <summary>
	''' Uses the same '@'-name-to-column rule and AND joining as the filtered GetDataRow, and puts
	''' the result in a table named "KNOCKINGBOX".
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As DataSet

		' returns a dataset object containing all records in the table, 
		' as returned by a "SELECT * FROM [KNOCKINGBOX]" SQL query with a WHERE clause
		' using parameters you provide.

		Try

			Dim strSQL As String
			Dim spParam As SqlClient.SqlParameter
			Dim lstrParams As New List(Of String)

			strSQL = "" _
			   & "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition]," _
			   & " [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException]," _
			   & " [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt]," _
			   & " [RFIDRightHook], [RFIDLeftHook]" _
			   & " FROM [KNOCKINGBOX]"

			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then
					Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
				End If
				lstrParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrParams.Count > 0 Then
				strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
			End If

			Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)

				cmdSelect.Parameters.AddRange(aspParams)

				Using adSelect As New SqlClient.SqlDataAdapter(cmdSelect)

					GetDataSet = New DataSet

					adSelect.Fill(GetDataSet, "KNOCKINGBOX")

				End Using

			End Using

		Catch thr_ex As Threading.ThreadAbortException
			Throw

		Catch ex As Exception
			Throw New ApplicationException( _
			 "clsDbKNOCKINGBOX.GetDataSet: Error retrieving data from table """ & "KNOCKINGBOX" & """: " & ex.Message, ex)

		End Try

	End Function

#End Region

	''' <summary>
	''' Rejects any character outside the allowed set. For example, "[fldKnockingBoxDateTime] DESC,
	''' fldKnockingBoxID" passes, while text containing ';', a quote, '(' or '-' throws.
	''' </summary>
	Private Shared Sub CheckOrderByClause(ByVal strOrderBy As String)

		' only column names, brackets, commas, dots, spaces and sort keywords are allowed.

		If strOrderBy Is Nothing Then Return

		' Char.IsLetterOrDigit also accepts non-ASCII letters and digits. ASC and DESC pass
		' because they are plain letters, and an empty string passes because there is nothing to
		' test.
		For Each chr As Char In strOrderBy
			If Not (Char.IsLetterOrDigit(chr) OrElse chr = "_"c OrElse chr = "["c OrElse chr = "]"c _
			 OrElse chr = ","c OrElse chr = "."c OrElse chr = " "c) Then
				Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
			End If
		Next
		' Each comma-separated item is one name with an optional ASC or DESC, so no further words
		' (another statement) can follow a column name.
		If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*([\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*)?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If

	End Sub

End Class
