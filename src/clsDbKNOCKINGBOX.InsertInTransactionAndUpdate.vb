' Writes rows of the KNOCKINGBOX table through ADO.NET SqlClient, with two inserts and four
' updates, all sent as parameterized commands. Both inserts run on an open connection and optional
' transaction owned by the caller; one lets the database assign the key and reads it back, the
' other writes a key the caller supplies. The updates come in pairs: one pair opens and closes its
' own connection from g_strConnectionString, the other uses a connection the caller has already
' opened. In each pair, one form writes every column and the other builds its SET list from
' whatever SqlParameter objects are passed. The fixed-column methods turn Nothing optional values
' into DBNull, and every method wraps failures other than thread aborts in an ApplicationException
' that keeps the original as its inner exception.
Imports System.Data.SqlClient

Partial Friend NotInheritable Class clsDbKNOCKINGBOX
#Region " Insert "
		''' <summary>
		''' Insert record to table <c>KNOCKINGBOX</c> with primary key value as return value.
		''' </summary>
		''' <param name="scConnection">
		''' The <see cref="SqlConnection"/> used to connect to database. Has to be already open.
		''' </param>
		''' <param name="stTransaction">
		''' The <see cref="SqlTransaction"/> used for the insert command. Can be <c>Nothing</c> (Visual Basic) or <c>null</c> (C#).
		''' </param>
		Friend Shared Function Insert _
				( _
					ByVal scConnection As SqlConnection, _
					ByVal stTransaction As SqlTransaction, _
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
					ByVal strRFIDLeftHook As String _
				) As Long
			' The key column is left out of the column list, so the database generates it; the
			' value is read back below.
			Const strSqlInsert As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], " & _
				"[fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], " & _
				"[fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]) VALUES " & _
				"(@fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, @fldKnockingBoxEarTag, " & _
				"@fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, @fldKnockingBoxDateTime, " & _
				"@fldKnockingBoxLiveWgt, @RFIDRightHook, @RFIDLeftHook)"
			' Stays 0 only if an exception escapes, so a normal return always carries the value
			' read after the insert.
			Dim lngReturn As Long
			Try
				' Passing stTransaction enlists the insert in the caller's transaction when there
				' is one; with Nothing the statement commits on its own. The caller owns the
				' connection and must have opened it, and this method never closes it.
				Using cmdInsert As New SqlCommand(strSqlInsert, scConnection, stTransaction)
					' RFID has no Nothing-to-DBNull mapping like the optional fields below, so
					' callers are expected to pass a string here.
					cmdInsert.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
					' Each optional field follows the same pattern: Nothing becomes DBNull.Value
					' so the column is stored as SQL NULL, otherwise the value is bound with the
					' listed SqlDbType.
					If strfldKnockingBoxSex Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
					End If
					' For the nullable value types, a Short? with a value is bound as its
					' underlying Short; one without a value takes the DBNull branch.
					If shtfldKnockingBoxDentition Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
					End If
					If strfldKnockingBoxEarTag Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
					End If
					If strfldKnockingBoxNotes Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
					End If
					' The processed flag is a plain Boolean, so it is always written as 0 or 1 and
					' never NULL.
					cmdInsert.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
					If strfldNLISException Is Nothing Then
						cmdInsert.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
					End If
			        If strfldNLISTestingAction Is Nothing Then
			            cmdInsert.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
			        Else
			            cmdInsert.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
			        End If
					If strfldNLISTestingInstructions Is Nothing Then
						cmdInsert.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
					End If
					' Bound as SqlDbType.DateTime, so the value must fall in that SQL type's
					' range; a value outside it fails at execution and is wrapped below.
					If dtfldKnockingBoxDateTime Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
					End If
					' Live weight is bound as SqlDbType.Decimal with no precision or scale set, so
					' the column definition decides how it is stored.
					If decfldKnockingBoxLiveWgt Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
					End If
					' Both hook tag columns are bound as NVarChar, unlike the VarChar text fields
					' above.
					If strRFIDRightHook Is Nothing Then
						cmdInsert.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
					End If
					If strRFIDLeftHook Is Nothing Then
						cmdInsert.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
					End If
					' The row count is not checked; any failure here raises an exception and skips
					' the identity read.
					cmdInsert.ExecuteNonQuery()
				End Using
				' Runs on the same connection and transaction as the insert, so the session-level
				' identity value it reads comes from that statement.
				Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					' ExecuteScalar returns the single value as an Object; if the session has no
					' identity value it returns DBNull, CLng throws, and the caller gets the
					' wrapped ApplicationException.
					lngReturn = CLng(cmdIdentity.ExecuteScalar)
				End Using
			Catch ex As Threading.ThreadAbortException
				' Thread aborts are rethrown unchanged so they are not hidden inside the
				' ApplicationException wrapper below.
				Throw
			Catch ex As Exception
				' The message carries the method and table name plus the original text, and the
				' original exception is kept as InnerException for callers that need the SQL error
				' details.
				Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
			End Try
			' Returned outside the Try, after both commands have been disposed.
			Return lngReturn
		End Function
		''' <summary>
		''' Insert record to table <c>KNOCKINGBOX</c>.
		''' </summary>
		''' <param name="scConnection">
		''' The <see cref="SqlConnection"/> used to connect to database. Has to be already open.
		''' </param>
		''' <param name="stTransaction">
		''' The <see cref="SqlTransaction"/> used for the insert command. Can be <c>Nothing</c> (Visual Basic) or <c>null</c> (C#).
		''' </param>
		Friend Shared Sub Insert _
				( _
					ByVal scConnection As SqlConnection, _
					ByVal stTransaction As SqlTransaction, _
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
					ByVal strRFIDLeftHook As String _
				)
			' This overload includes fldKnockingBoxID in the column list, so the caller decides
			' the key rather than the database.
			Const strSqlInsert As String = "INSERT INTO [KNOCKINGBOX] ([fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], " & _
				"[fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], " & _
				"[fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]) VALUES " & _
				"(@fldKnockingBoxID, @fldKnockingBoxRFID, @fldKnockingBoxSex, @fldKnockingBoxDentition, " & _
				"@fldKnockingBoxEarTag, @fldKnockingBoxNotes, @fldKnockingBoxProcessed, @fldNLISException, @fldNLISTestingAction, @fldNLISTestingInstructions, " & _
				"@fldKnockingBoxDateTime, @fldKnockingBoxLiveWgt, @RFIDRightHook, @RFIDLeftHook)"
			' Has the same connection and transaction rules as the generating insert, with no
			' identity read afterwards.
			Try
				Using cmdInsert As New SqlCommand(strSqlInsert, scConnection, stTransaction)
					' The key is bound as BigInt from a Long. An ID that collides with an existing
					' key is rejected by the database and reaches the caller as the wrapped
					' ApplicationException.
					cmdInsert.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
					' As in the other insert, RFID is bound without a Nothing check.
					cmdInsert.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
					If strfldKnockingBoxSex Is Nothing  Then
						cmdInsert.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
					End If
				    If shtfldKnockingBoxDentition Is Nothing  Then
				        cmdInsert.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
				    Else
				        cmdInsert.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
				    End If
					If strfldKnockingBoxEarTag Is Nothing  Then
						cmdInsert.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
					End If
					If strfldKnockingBoxNotes Is Nothing  Then
						cmdInsert.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
					End If
					cmdInsert.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
	                If strfldNLISException Is Nothing Then
	                    cmdInsert.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
	                Else
	                    cmdInsert.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
	                End If
	                If strfldNLISTestingAction Is Nothing Then
	                    cmdInsert.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
	                Else
	                    cmdInsert.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
	                End If
	                If strfldNLISTestingInstructions Is Nothing Then
	                    cmdInsert.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
	                Else
	                    cmdInsert.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
	                End If
					If dtfldKnockingBoxDateTime Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
					End If
					If decfldKnockingBoxLiveWgt Is Nothing Then
						cmdInsert.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
					End If
					If strRFIDRightHook Is Nothing Then
						cmdInsert.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
					End If
					If strRFIDLeftHook Is Nothing Then
						cmdInsert.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdInsert.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
					End If
					' This is the only statement sent; nothing is returned because the caller
					' already knows the key.
					cmdInsert.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				' Thread aborts pass through untouched, as in the generating insert.
				Throw
			Catch ex As Exception
				' Uses the same message prefix as the generating insert, so the text alone does
				' not show which overload failed.
				Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
			End Try
		End Sub
#End Region

#Region " Update "
		''' <summary>
		''' Update record in table <c>KNOCKINGBOX</c>. Primary key is used in the <c>WHERE</c> clause.
		''' </summary>
		Friend Shared Sub Update _
				( _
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
					ByVal strRFIDLeftHook As String _
				)
			' Overwrites every non-key column of the row whose key matches, so the caller must
			' pass current values for fields it does not mean to change; a Nothing optional
			' argument clears that column to NULL.
			Const strSqlUpdate As String = "UPDATE [KNOCKINGBOX] SET [fldKnockingBoxRFID] = @fldKnockingBoxRFID, [fldKnockingBoxSex] = @fldKnockingBoxSex, " & _
				"[fldKnockingBoxDentition] = @fldKnockingBoxDentition, [fldKnockingBoxEarTag] = @fldKnockingBoxEarTag, [fldKnockingBoxNotes] = @fldKnockingBoxNotes, " & _
				"[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed, [fldNLISException] = @fldNLISException, [fldNLISTestingAction] = @fldNLISTestingAction, " & _
				"[fldNLISTestingInstructions] = @fldNLISTestingInstructions, " & _
				"[fldKnockingBoxDateTime] = @fldKnockingBoxDateTime, " & _
				"[fldKnockingBoxLiveWgt] = @fldKnockingBoxLiveWgt, [RFIDRightHook] = @RFIDRightHook, [RFIDLeftHook] = @RFIDLeftHook " & _
				"WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
			' Declared outside the Using blocks so each object can be created before its Using
			' takes ownership and disposes it.
			Dim scConnection	As SqlConnection
			Dim cmdUpdate		As SqlCommand
			Try
				' Opens a fresh connection from the shared connection string, so this update is
				' never part of a caller's transaction and commits by itself.
				scConnection = New SqlConnection(g_strConnectionString)
				Using scConnection
					' The connection must be opened before the command executes; an open failure
					' is wrapped like any other error.
					scConnection.Open
					cmdUpdate = New SqlCommand(strSqlUpdate, scConnection)
					Using cmdUpdate
						' The key is bound first, but SqlClient matches parameters by name, so the
						' order of Add calls does not matter.
						cmdUpdate.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
						' RFID is written as given, with no DBNull mapping.
						cmdUpdate.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
						If strfldKnockingBoxSex Is Nothing Then
							cmdUpdate.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
						End If
						If shtfldKnockingBoxDentition Is Nothing Then
							cmdUpdate.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
						End If
						If strfldKnockingBoxEarTag Is Nothing Then
							cmdUpdate.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
						End If
						If strfldKnockingBoxNotes Is Nothing  Then
							cmdUpdate.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
						End If
						cmdUpdate.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
	                    If strfldNLISException Is Nothing Then
	                        cmdUpdate.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
	                    Else
	                        cmdUpdate.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
	                    End If
	                    If strfldNLISTestingAction Is Nothing Then
	                        cmdUpdate.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
	                    Else
	                        cmdUpdate.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
	                    End If
	                    If strfldNLISTestingInstructions Is Nothing Then
	                        cmdUpdate.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
	                    Else
	                        cmdUpdate.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
	                    End If
						If dtfldKnockingBoxDateTime Is Nothing Then
							cmdUpdate.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
						End If
						If decfldKnockingBoxLiveWgt Is Nothing Then
							cmdUpdate.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
						End If
						If strRFIDRightHook Is Nothing Then
							cmdUpdate.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
						End If
						If strRFIDLeftHook Is Nothing Then
							cmdUpdate.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							cmdUpdate.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
						End If
						' The affected-row count is ignored; a key that matches no row completes
						' with no error and changes nothing.
						cmdUpdate.ExecuteNonQuery
					End Using
					' Close runs only on success, and the End Using below disposes the connection
					' on every path, so the connection is released even when the command throws.
					scConnection.Close
				End Using
			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				' Failures from opening the connection, binding the parameters or executing the
				' statement all surface as this one exception type.
				Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
			End Try
		End Sub
		''' <summary>
		''' Update record in table <c>KNOCKINGBOX</c>. Primary key is used in the <c>WHERE</c> clause.
		''' </summary>
		''' <param name="aspParams">
		''' An array of <see cref="SqlParameter"/>.
		''' </param>
		Friend Shared Sub Update _
				( _
					ByVal lngfldKnockingBoxID As Long, _
					ByVal ParamArray aspParams() As SqlParameter _
				)
			' The statement text is built at run time from the caller's parameter names.
			Dim strSQL			As String
			' Collects one "[column] = @name" fragment for each parameter passed.
			Dim lstrSet			As New List(Of String)
			Dim scConnection	As SqlConnection
			Dim cmdUpdate		As SqlCommand
			Try
				' Each parameter name must equal a column name with a leading '@', because the
				' column name is derived from it.
				For Each spParam As SqlParameter In aspParams
					' The ApplicationException thrown here is caught by the general handler below
					' and wrapped again, so the caller sees the Update message with this one as
					' InnerException.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' Strips the leading '@' for the column and keeps the full name as the
						' placeholder; for example "@fldKnockingBoxNotes" yields
						' "[fldKnockingBoxNotes] = @fldKnockingBoxNotes".
						lstrSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' With two parameters named @fldKnockingBoxSex and @fldKnockingBoxProcessed this
				' gives "UPDATE [KNOCKINGBOX] SET [fldKnockingBoxSex] = @fldKnockingBoxSex,
				' [fldKnockingBoxProcessed] = @fldKnockingBoxProcessed WHERE [fldKnockingBoxID] =
				' @fldKnockingBoxID". With no parameters the SET list is empty, the statement
				' fails to parse, and the error is wrapped below.
				strSQL = "UPDATE [KNOCKINGBOX] SET " & String.Join(", ", lstrSet.ToArray) & " WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
				' Like the full-column update, this overload uses its own connection outside any
				' caller transaction.
				scConnection = New SqlConnection(g_strConnectionString)
				Using scConnection
					scConnection.Open
					cmdUpdate = New SqlCommand(strSQL, scConnection)
					Using cmdUpdate
						' The method adds the key parameter itself, so callers pass only the
						' columns to change.
						cmdUpdate.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
						' The caller's SqlParameter objects, with their types and values, are
						' added as given; a parameter already held by another command's collection
						' cannot be added, so fresh objects are needed for each call.
						cmdUpdate.Parameters.AddRange(aspParams)
						' As with the other updates, zero affected rows is not treated as an
						' error.
						cmdUpdate.ExecuteNonQuery
					End Using
					scConnection.Close
				End Using
			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				' Name-check failures, SQL errors and connection errors all arrive here and get
				' the same prefix.
				Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
			End Try
		End Sub
		''' <summary>
		''' Update record in table <c>KNOCKINGBOX</c>. Primary key is used in the <c>WHERE</c> clause.
		''' </summary>
		Friend Shared Sub Update _
				( _
					ByVal scConnection As SqlConnection, _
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
					ByVal strRFIDLeftHook As String _
				)
			' Has the same full-column SET and key WHERE as the self-connecting overload, but runs
			' on the caller's connection.
			Const strSqlUpdate As String = "UPDATE [KNOCKINGBOX] SET [fldKnockingBoxRFID] = @fldKnockingBoxRFID, [fldKnockingBoxSex] = @fldKnockingBoxSex, " & _
				"[fldKnockingBoxDentition] = @fldKnockingBoxDentition, [fldKnockingBoxEarTag] = @fldKnockingBoxEarTag, [fldKnockingBoxNotes] = @fldKnockingBoxNotes, " & _
				"[fldKnockingBoxProcessed] = @fldKnockingBoxProcessed, [fldNLISException] = @fldNLISException, [fldNLISTestingAction] = @fldNLISTestingAction, " & _
				"[fldNLISTestingInstructions] = @fldNLISTestingInstructions, " & _
				"[fldKnockingBoxDateTime] = @fldKnockingBoxDateTime, " & _
				"[fldKnockingBoxLiveWgt] = @fldKnockingBoxLiveWgt, [RFIDRightHook] = @RFIDRightHook, [RFIDLeftHook] = @RFIDLeftHook " & _
				"WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
			' Only the command is created and disposed here; the connection stays open and owned
			' by the caller.
			Dim cmdUpdate	As SqlCommand
			Try
				' No transaction is passed, so the connection must already be open and must not
				' have a pending local transaction, because SqlClient refuses to run a command
				' that is not enlisted in one.
				cmdUpdate = New SqlCommand(strSqlUpdate, scConnection)
				Using cmdUpdate
					' Binds the key for the WHERE clause; the fields below are bound with the same
					' Nothing-to-DBNull rules as the other overloads.
					cmdUpdate.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
					cmdUpdate.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
					If strfldKnockingBoxSex Is Nothing Then
						cmdUpdate.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
					End If
					If shtfldKnockingBoxDentition Is Nothing Then
						cmdUpdate.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
					End If
					If strfldKnockingBoxEarTag Is Nothing Then
						cmdUpdate.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
					End If
					If strfldKnockingBoxNotes Is Nothing  Then
						cmdUpdate.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
					End If
					cmdUpdate.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed
	                If strfldNLISException Is Nothing Then
	                    cmdUpdate.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = DBNull.Value
	                Else
	                    cmdUpdate.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
	                End If
	                If strfldNLISTestingAction Is Nothing Then
	                    cmdUpdate.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = DBNull.Value
	                Else
	                    cmdUpdate.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
	                End If
	                If strfldNLISTestingInstructions Is Nothing Then
	                    cmdUpdate.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = DBNull.Value
	                Else
	                    cmdUpdate.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
	                End If
					If dtfldKnockingBoxDateTime Is Nothing Then
						cmdUpdate.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
					End If
					If decfldKnockingBoxLiveWgt Is Nothing Then
						cmdUpdate.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
					End If
					If strRFIDRightHook Is Nothing Then
						cmdUpdate.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
					End If
					If strRFIDLeftHook Is Nothing Then
						cmdUpdate.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						cmdUpdate.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
					End If
					' The command runs immediately on the shared connection; unlike the
					' self-connecting overload, nothing is closed afterwards.
					cmdUpdate.ExecuteNonQuery
				End Using
			Catch ex As Threading.ThreadAbortException
				' Thread aborts are rethrown as they are, as in every method here.
				Throw
			Catch ex As Exception
				' Uses the same wrapper message as the other updates.
				Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
			End Try
		End Sub
		''' <summary>
		''' Update record in table <c>KNOCKINGBOX</c>. Primary key is used in the <c>WHERE</c> clause.
		''' </summary>
		''' <param name="aspParams">
		''' An array of <see cref="SqlParameter"/>.
		''' </param>
		Friend Shared Sub Update _
				( _
					ByVal scConnection As SqlConnection, _
					ByVal lngfldKnockingBoxID As Long, _
					ByVal ParamArray aspParams() As SqlParameter _
				)
			' This is the dynamic SET form of the caller-connection update and builds the same
			' statement text as the self-connecting one.
			Dim strSQL			As String
			Dim lstrSet			As New List(Of String)
			Dim cmdUpdate		As SqlCommand
			Try
				' The '@' check on every name runs before any command is created, so a bad name
				' never reaches the database.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' The column name comes straight from the parameter name, so a misspelled
						' name becomes an unknown-column error at execution.
						lstrSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' An empty parameter array produces an empty SET list here, and the resulting
				' execution error is wrapped below.
				strSQL = "UPDATE [KNOCKINGBOX] SET " & String.Join(", ", lstrSet.ToArray) & " WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
				' No transaction is set on the command, so the same open-connection,
				' no-pending-transaction precondition applies as in the full-column overload.
				cmdUpdate = New SqlCommand(strSQL, scConnection)
				Using cmdUpdate
					' The key parameter is supplied here, so the caller must not pass its own
					' @fldKnockingBoxID.
					cmdUpdate.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
					' The caller's parameters are attached as is, with their own SqlDbType and
					' value, including any DBNull the caller chose.
					cmdUpdate.Parameters.AddRange(aspParams)
					cmdUpdate.ExecuteNonQuery
				End Using
			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				' The caller keeps its connection open after the failure; only the command has
				' been disposed.
				Throw New ApplicationException("clsDbKNOCKINGBOX.Update: Error updating record in table ""KNOCKINGBOX"": " & ex.Message, ex)
			End Try
		End Sub
#End Region

End Class
