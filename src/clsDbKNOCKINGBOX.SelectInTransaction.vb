Partial Friend NotInheritable Class clsDbKNOCKINGBOX
#Region "Methods"
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB and returns in a DataTable.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataTable containing selected records.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataTable
		' Exact-match query. Each parameter in aspParams both names the column to filter and
		' carries the value to compare.
		Try
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			' This fourteen-column list is repeated in every method of the class. A schema change
			' must be made in each copy, or different callers get tables of different shapes.
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				' This check runs inside the Try, so a bad name reaches the caller as an
				' ApplicationException wrapped in a second ApplicationException. The '@' message
				' is in InnerException.
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				' The parameter name without its '@' becomes the column name, so
				' "@fldKnockingBoxSex" filters on [fldKnockingBoxSex]. The name must match a
				' KNOCKINGBOX column exactly, or the query fails when it runs. Trim strips '@'
				' from both ends of the name, not only the front.
				lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrWhere.Count > 0 Then
				' Filters are joined with AND in the order given. For example,
				' "@fldKnockingBoxEarTag" and "@fldKnockingBoxProcessed" give "WHERE
				' [fldKnockingBoxEarTag] = @fldKnockingBoxEarTag AND [fldKnockingBoxProcessed] =
				' @fldKnockingBoxProcessed". With no parameters the WHERE clause is left out and
				' every row is returned.
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			' stTransaction must be Nothing when scConnection has no open transaction, and
			' otherwise must be that connection's transaction. SqlClient rejects the command at
			' Fill if they disagree.
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				' The caller's SqlParameter objects are attached as they are. ADO.NET refuses a
				' parameter that already belongs to another command's collection, so pass new
				' parameter objects on each call instead of reusing ones from an earlier call.
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataTable = New DataTable("KNOCKINGBOX")
					' Fill opens scConnection if it is closed and closes it again afterwards; an
					' open connection is left open. No matching rows gives an empty table that
					' still has the columns, not an error.
					adData.Fill(GetDataTable)
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			' A thread abort is rethrown as itself, so the general catch below does not turn it
			' into an ApplicationException.
			Throw
		Catch ex As Exception
			' Every other failure, SQL errors included, is wrapped with the method and table name,
			' and the original exception is kept as InnerException. Nothing is returned on
			' failure.
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataTable: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB sorts it and returns in a DataTable.
	''' </summary>
	''' <param name="strOrderBy">ORDER BY clause (without "ORDER BY").</param><param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataTable containing selected records.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataTable
		' Same filter as GetDataTable with parameters, plus a caller-supplied ORDER BY.
		Try
			CheckOrderByClause(strOrderBy)
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				' Each parameter adds one "=" condition. Passing the same name twice makes
				' SqlClient reject the duplicate parameter.
				lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrWhere.Count > 0 Then
				' Conditions are combined with AND only. There is no way here to ask for rows
				' matching any one of several values.
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			' strOrderBy is inserted as SQL text, not as a parameter, so it must be a valid column
			' list such as "[fldKnockingBoxDateTime] DESC". An empty string leaves a bare ORDER BY
			' and the command fails. It is appended after the WHERE clause because SQL requires
			' that order.
			sqSelect &= " ORDER BY " & strOrderBy
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataTableSort = New DataTable("KNOCKINGBOX")
					adData.Fill(GetDataTableSort)
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataTable: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB and returns in a DataTable.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataTable containing selected records.
	''' </returns>
	''' <remarks>
	''' 	Uses LIKE operator when value is a string, otherwise uses equal operator.
	''' </remarks>
	''' <exception cref="ApplicationException">Invalid parameter name - it should start with @.</exception>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataTableLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataTable
		' Filter where String values compare with LIKE and all other values with "=". Mixing both
		' kinds in one call is allowed.
		Try
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				' Only a String value selects LIKE, so the caller supplies any wildcards. "%123"
				' matches values ending in 123, while "123" with no wildcard matches only that
				' value. Other types, DBNull included, use "=". A column = NULL test matches no
				' rows under the default ANSI_NULLS setting.
				If TypeOf spParam.Value Is String Then
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrWhere.Count > 0 Then
				' With no parameters there is no WHERE, so the LIKE variant also returns every
				' row.
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataTableLike = New DataTable("KNOCKINGBOX")
					' Fill runs the command once and copies all matching rows. Later changes in
					' the database are not reflected in the table.
					adData.Fill(GetDataTableLike)
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataTable: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB sorts it and returns in a DataTable.
	''' </summary>
	''' <param name="strOrderBy">ORDER BY clause (without "ORDER BY").</param><param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataTable containing selected records.
	''' </returns>
	''' <remarks>
	''' 	Uses LIKE operator when value is a string, otherwise uses equal operator.
	''' </remarks>
	''' <exception cref="ApplicationException">Invalid parameter name - it should start with @.</exception>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataTable
		' LIKE filter as in GetDataTableLike, plus a caller-supplied ORDER BY.
		Try
			CheckOrderByClause(strOrderBy)
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				If TypeOf spParam.Value Is String Then
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrWhere.Count > 0 Then
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			' ORDER BY is added after the LIKE and "=" conditions, and applies whether or not any
			' filter was given.
			sqSelect &= " ORDER BY " & strOrderBy
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataTableLikeSort = New DataTable("KNOCKINGBOX")
					adData.Fill(GetDataTableLikeSort)
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataTable: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select record from DB by Primary Key and returns in a DataTable.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="lngfldKnockingBoxID">Input parameter.</param>
	''' <returns>
	''' 	DataTable containing selected records.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldKnockingBoxID As Long) As DataTable
		' Lookup by fldKnockingBoxID only. The parameter is created here, so the caller passes a
		' plain value, not a SqlParameter.
		Try
			Dim sqSelect As String
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX] " &
						"WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				' The Long argument makes AddWithValue send a bigint parameter. If no row has this
				' ID, the table comes back empty rather than throwing.
				cmSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataTable = New DataTable("KNOCKINGBOX")
					adData.Fill(GetDataTable)
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataTable: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select record from DB by Primary Key sorts it and returns in a DataTable.
	''' </summary>
	''' <param name="strOrderBy">ORDER BY clause (without "ORDER BY").</param><param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="lngfldKnockingBoxID">Input parameter.</param>
	''' <returns>
	''' 	DataTable containing selected records.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldKnockingBoxID As Long) As DataTable
		Try
			CheckOrderByClause(strOrderBy)
			Dim sqSelect As String
			' The ID filter comes before ORDER BY in the same string, so strOrderBy only reorders
			' rows already limited to this ID.
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX] " &
						"WHERE [fldKnockingBoxID] = @fldKnockingBoxID ORDER BY " & strOrderBy

			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataTableSort = New DataTable("KNOCKINGBOX")
					adData.Fill(GetDataTableSort)
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataTable: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select all records from DB and returns in a DataSet.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param>
	''' <returns>
	''' 	DataSet containing the data. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As DataSet
		Try
			Dim sqSelect As String
			' No WHERE clause, so every row of KNOCKINGBOX is loaded into memory at once.
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSet = New DataSet()
					' Rows land in a table named "KNOCKINGBOX", so callers read
					' ds.Tables("KNOCKINGBOX") rather than relying on a default table name.
					adData.Fill(GetDataSet, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select all records from DB sorts it and returns in a DataSet.
	''' </summary>
	''' <param name="strOrderBy">ORDER BY clause (without "ORDER BY").</param><param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param>
	''' <returns>
	''' 	DataSet containing the data. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As DataSet
		Try
			CheckOrderByClause(strOrderBy)
			Dim sqSelect As String
			' All rows, ordered by strOrderBy. The ORDER BY is part of the literal, so an empty
			' strOrderBy fails here too.
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX] ORDER BY " & strOrderBy
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSetSort = New DataSet()
					' Sorting is done by the server, so the DataTable rows arrive already in
					' strOrderBy order.
					adData.Fill(GetDataSetSort, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB and returns in a DataSet.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataSet containing selected records. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataSet
		' DataSet form of the exact-match filter. The single table is named "KNOCKINGBOX" whatever
		' filters are passed.
		Try
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrWhere.Count > 0 Then
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				' The same parameter objects supply both the column names above and the values
				' sent, so a name used in the WHERE text always has a matching parameter.
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSet = New DataSet()
					adData.Fill(GetDataSet, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB sorts it and returns in a DataSet.
	''' </summary>
	''' <param name="strOrderBy">ORDER BY clause (without "ORDER BY").</param><param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataSet containing selected records. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataSet
		' Exact-match filter plus ORDER BY, returned in a DataSet.
		Try
			CheckOrderByClause(strOrderBy)
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
			Next

			If lstrWhere.Count > 0 Then
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			' Appended after the optional WHERE, so sorting still applies when aspParams is empty.
			sqSelect &= " ORDER BY " & strOrderBy
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSetSort = New DataSet()
					adData.Fill(GetDataSetSort, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB and returns in a DataSet.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataSet containing selected records. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' <remarks>
	''' 	Uses LIKE operator when value is a string, otherwise uses equal operator.
	''' </remarks>
	''' <exception cref="ApplicationException">Invalid parameter name - it should start with @.</exception>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataSet
		' DataSet form of the LIKE filter. String values need their own wildcards to match
		' partially.
		Try
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				If TypeOf spParam.Value Is String Then
					' A String with no wildcard still matches only that value, though LIKE ignores
					' trailing spaces the way "=" does.
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrWhere.Count > 0 Then
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSetLike = New DataSet()
					adData.Fill(GetDataSetLike, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select data from DB sorts it and returns in a DataSet.
	''' </summary>
	''' <param name="strOrderBy">ORDER BY clause (without "ORDER BY").</param><param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="aspParams">Variable number of parameters. All parameters must start with '@' exactly as they appear in
	''' the WHERE clause.</param>
	''' <returns>
	''' 	DataSet containing selected records. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' <remarks>
	''' 	Uses LIKE operator when value is a string, otherwise uses equal operator.
	''' </remarks>
	''' <exception cref="ApplicationException">Invalid parameter name - it should start with @.</exception>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As DataSet
		' LIKE filter plus ORDER BY, returned in a DataSet.
		Try
			CheckOrderByClause(strOrderBy)
			Dim sqSelect As String
			Dim lstrWhere As New List(Of String)
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX]"
			Dim spParam As SqlClient.SqlParameter
			For Each spParam In aspParams
				If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. " & _
							"Parameter: " & spParam.ParameterName)
				If TypeOf spParam.Value Is String Then
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
				Else
					lstrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				End If
			Next

			If lstrWhere.Count > 0 Then
				sqSelect &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
			End If

			' strOrderBy goes in after all the conditions, so it sorts only the rows the filters
			' keep.
			sqSelect &= " ORDER BY " & strOrderBy
			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddRange(aspParams)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSetLikeSort = New DataSet()
					adData.Fill(GetDataSetLikeSort, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Select record from DB by Primary Key and returns it in a DataSet.
	''' </summary>
	''' <param name="scConnection">Valid SqlConnection object.</param><param name="stTransaction">Valid SqlTransaction object or Nothing.</param><param name="lngfldKnockingBoxID">Input parameter.</param>
	''' <returns>
	''' 	DataSet containing the selected record. Table name "KNOCKINGBOX" is used.
	''' </returns>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldKnockingBoxID As Long) As DataSet
		' DataSet form of the ID lookup. A missing ID gives a DataSet whose "KNOCKINGBOX" table
		' has no rows.
		Try
			Dim sqSelect As String
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX] " &
						"WHERE [fldKnockingBoxID] = @fldKnockingBoxID"

			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				' The value is boxed as Long, so the parameter is typed bigint regardless of the
				' column's own integer type.
				cmSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetDataSet = New DataSet()
					adData.Fill(GetDataSet, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetDataSet: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

	''' <summary>
	''' 	Gets record by primary key in DataSet. 
	''' </summary>
	''' <param name="scConnection">
	''' 	Valid Opened sql connection object.
	''' </param>
	''' <param name="stTransaction">
	''' 	Valid sql transaction object.
	''' </param>
	''' <param name="lngfldKnockingBoxID">
	''' 	Primary key.
	''' </param>
	''' <returns>
	''' 	DataSet containing 1 record.
	''' </returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldKnockingBoxID As Long) As DataSet
		' Same query and result shape as GetDataSet by ID. An absent ID yields an empty
		' "KNOCKINGBOX" table, not Nothing and not an exception.
		Try
			Dim sqSelect As String
			sqSelect = "SELECT [fldKnockingBoxID], " &
						"[fldKnockingBoxRFID], " &
						"[fldKnockingBoxSex], " &
						"[fldKnockingBoxDentition], " &
						"[fldKnockingBoxEarTag], " &
						"[fldKnockingBoxNotes], " &
						"[fldKnockingBoxProcessed], " &
						"[fldNLISException], " &
						"[fldNLISTestingAction], " &
						"[fldNLISTestingInstructions], " &
						"[fldKnockingBoxDateTime], " &
						"[fldKnockingBoxLiveWgt], " &
						"[RFIDRightHook], " &
						"[RFIDLeftHook] " &
						"FROM [KNOCKINGBOX] " &
						"WHERE [fldKnockingBoxID] = @fldKnockingBoxID"


			Using cmSelect As New SqlClient.SqlCommand(sqSelect, scConnection, stTransaction)
				cmSelect.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
				Using adData As New SqlClient.SqlDataAdapter(cmSelect)
					GetRecord = New DataSet()
					' The DataSet is created before Fill, so a failure inside Fill leaves nothing
					' returned and only the wrapped exception reaches the caller.
					adData.Fill(GetRecord, "KNOCKINGBOX")
				End Using
			End Using
		Catch ex As System.Threading.ThreadAbortException
			Throw
		Catch ex As Exception
			Throw New ApplicationException("clsDbKNOCKINGBOX.GetRecord: " & _
					"Error retrieving data from table ""KNOCKINGBOX"": " & ex.Message, ex)
		End Try
	End Function

#End Region ' Methods

End Class
