' Reads, counts and deletes rows of the KNOCKINGBOX table through SqlClient. GetRecord and
' GetRecordLike turn each parameter's name into a column filter and run on a connection and
' transaction the caller supplies. The Delete overloads either open their own connection from
' g_strConnectionString or use the caller's connection and optional transaction. GetCount, the
' date-based Delete and GetDataSetDisplay cover one calendar day by writing formatted date text
' into the SQL, and CheckRFiD tests whether an RFID value is present. Only the record and
' id-delete methods wrap errors in ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Friend NotInheritable Class clsDbKNOCKINGBOX

#Region "Public Shared Methods"
    ''' <summary>
    ''' Gets data from the table "KNOCKINGBOX" for the given DbConnection
    ''' </summary><returns>A DataSet with the data from the table</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
                                  ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Dim dsData As DataSet
        Dim strSql As String
        Dim asWhere As New List(Of String)
        Try
            strSql = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"

            ' Each parameter's name without '@' becomes the column name, so "@fldKnockingBoxSex"
            ' yields "[fldKnockingBoxSex] = @fldKnockingBoxSex". Filters are joined with AND, and
            ' with no parameters the whole table is returned.
            For Each spParam As SqlParameter In aspParams
                ' The name serves as both the column and the placeholder, so a name without '@'
                ' could not be bound to the SQL text and is rejected before any query runs.
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' Trim removes every leading and trailing '@', and the rest of the name is
                ' inserted into the SQL text as written, so it must be an existing column name.
                asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray(), " AND ")

            Using scmData As New SqlCommand(strSql, scConnection, stTransaction)
                ' The caller's SqlParameter objects are attached to this command's collection.
                ' ADO.NET refuses to add a parameter that still belongs to another command's
                ' collection, so callers should pass new parameters on each call.
                scmData.Parameters.AddRange(aspParams)
                Using sdaData As New SqlDataAdapter(scmData)
                    dsData = New DataSet()
                    ' Results land in a DataTable named "KNOCKINGBOX". Fill opens a closed
                    ' connection and closes it afterwards, but it leaves an open connection open.
                    sdaData.Fill(dsData, "KNOCKINGBOX")
                End Using
            End Using
        Catch cause As ThreadAbortException
            ' ThreadAbortException is rethrown unchanged so it is not wrapped by the general
            ' handler below.
            Throw
        Catch cause As Exception
            ' The original exception is kept as InnerException, and its message is copied into the
            ' new one.
            Throw New ApplicationException("clsDbKNOCKINGBOX.GetRecord: " & _
                                           "Error retrieving data from table ""KNOCKINGBOX"": " & cause.Message, cause)
        End Try
        Return dsData
    End Function

    ''' <summary>
    ''' Gets data from the table "KNOCKINGBOX" for the given DbConnection
    ''' </summary><returns>A DataSet with the data from the table</returns>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        Dim dsData As DataSet
        Dim strSql As String
        Dim asWhere As New List(Of String)
        Try
            strSql = "SELECT [fldKnockingBoxID], [fldKnockingBoxRFID], [fldKnockingBoxSex], [fldKnockingBoxDentition], [fldKnockingBoxEarTag], [fldKnockingBoxNotes], [fldKnockingBoxProcessed], [fldNLISException], [fldNLISTestingAction], [fldNLISTestingInstructions], [fldKnockingBoxDateTime], [fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook] FROM [KNOCKINGBOX]"
            For Each spParam As SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                ' String values are matched with LIKE, so the caller supplies any wildcards. For
                ' example, "@fldKnockingBoxEarTag" set to "AB%" matches ear tags that begin with
                ' AB. Every other value, DBNull included, is matched with =.
                If TypeOf spParam.Value Is String Then
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If
            Next
            If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray(), " AND ")

            Using scmData As New SqlCommand(strSql, scConnection, stTransaction)
                scmData.Parameters.AddRange(aspParams)
                Using sdaData As New SqlDataAdapter(scmData)
                    dsData = New DataSet()
                    sdaData.Fill(dsData, "KNOCKINGBOX")
                End Using
            End Using
        Catch cause As ThreadAbortException
            Throw
        Catch cause As Exception
            Throw New ApplicationException("clsDbKNOCKINGBOX.GetRecord: " & _
                                           "Error retrieving data from table ""KNOCKINGBOX"": " & cause.Message, cause)
        End Try
        Return dsData
    End Function

    ''' <summary>
    ''' Deletes data in the table "KNOCKINGBOX" where "[fldKnockingBoxID]" is equal to the given Id
    ''' </summary>
    Friend Shared Sub Delete(ByVal lngfldKnockingBoxID As Long)
        Try
            Dim strSql As String = "DELETE FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
            ' This overload uses its own connection, so the delete commits at once and is outside
            ' any transaction the caller holds.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scmCommand As New SqlCommand(strSql, scConnection)
                    scmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                    scmCommand.ExecuteNonQuery()
                End Using
                scConnection.Close()
            End Using

        Catch cause As ThreadAbortException
            Throw
        Catch cause As Exception
            Throw New ApplicationException("clsDbKNOCKINGBOX.Delete: Error deleting data from table ""KNOCKINGBOX"": " & cause.Message, cause)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes data in the table "KNOCKINGBOX" where "[fldKnockingBoxID]" is equal to the given Id
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldKnockingBoxID As Long)
        Try
            Dim strSql As String = "DELETE FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
            ' The connection must already be open. No transaction is attached, so SqlClient
            ' refuses to run the command if the connection has a pending local transaction; use
            ' the overload that takes one instead.
            Using scmCommand As New SqlCommand(strSql, scConnection)
                scmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                scmCommand.ExecuteNonQuery()
            End Using
        Catch cause As ThreadAbortException
            Throw
        Catch cause As Exception
            Throw New ApplicationException("clsDbKNOCKINGBOX.Delete: Error deleting data from table ""KNOCKINGBOX"": " & cause.Message, cause)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes data in the table "KNOCKINGBOX" where "[fldKnockingBoxID]" is equal to the given Id
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldKnockingBoxID As Long)
        Try
            Dim strSql As String = "DELETE FROM [KNOCKINGBOX] WHERE [fldKnockingBoxID] = @fldKnockingBoxID"
            ' The delete joins the caller's transaction, so it only takes effect when that
            ' transaction commits and is undone on rollback.
            Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                scmCommand.Parameters.AddWithValue("@fldKnockingBoxID", lngfldKnockingBoxID)
                ' If no row matches the id, zero rows are affected and no error is raised.
                scmCommand.ExecuteNonQuery()
            End Using
        Catch cause As ThreadAbortException
            Throw
        Catch cause As Exception
            Throw New ApplicationException("clsDbKNOCKINGBOX.Delete: Error deleting data from table ""KNOCKINGBOX"": " & cause.Message, cause)
        End Try
    End Sub

    Friend Shared Function GetCount() As Integer
        ' The value 1 is only kept if the reader returns no row. COUNT(*) always returns one row,
        ' so the result is today's count, which is 0 when there are no rows.
        Dim intNoofrecords As Integer = 1
        Dim SQuery As String
        ' Today's date is written as yyyy-MM-dd between 00:00:00 and 23:59:59. Rows stamped after
        ' 23:59:59 but before midnight, such as 23:59:59.5, fall outside the range.
        SQuery = "SELECT COUNT(*) AS NoOfRecords FROM KNOCKINGBOX " & _
                 "WHERE (fldKnockingBoxDateTime BETWEEN CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd") & " 00:00:00', 102) " & _
                 "AND CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd") & " 23:59:59', 102))"

        Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
            scConn.Open()
            Dim scmdCmd As New SqlCommand(SQuery, scConn)
            ' The loop keeps the value from the last row read. With COUNT(*) there is exactly one
            ' row.
            Dim MyReader As SqlClient.SqlDataReader = scmdCmd.ExecuteReader()
            While MyReader.Read
                intNoofrecords = CInt(MyReader.Item(0))
            End While
            MyReader.Close()
            scConn.Close()
        End Using
        Return intNoofrecords
    End Function

    ''' <summary>
    ''' Only the calendar date of dtdate is used and its time of day is ignored. The return value is
    ''' the number of rows removed for that whole day, and 0 means there were none.
    ''' </summary>
    Friend Shared Function Delete(ByVal dtdate As Date) As Integer
        Dim SQuery As String
        SQuery = "DELETE FROM KNOCKINGBOX" & _
                 " WHERE (fldKnockingBoxDateTime BETWEEN CONVERT(DATETIME, '" & Format(dtdate, "yyyy-MM-dd") & " 00:00:00', 102) " & _
                 "AND CONVERT(DATETIME, '" & Format(dtdate, "yyyy-MM-dd") & " 23:59:59', 102))"
        ' The value comes from ExecuteNonQuery, which returns the number of rows the DELETE
        ' affected.
        Dim numRowsDeleted As Integer

        Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
            scConn.Open()
            Using scCmd As New SqlCommand(SQuery, scConn)
                numRowsDeleted = scCmd.ExecuteNonQuery()
            End Using
            scConn.Close()
        End Using
        Return numRowsDeleted
    End Function

    ''' <summary>
    ''' Returns True when at least one row's fldKnockingBoxRFID equals the given text. The query
    ''' reads only ids, and the loop just sets a flag for each row it finds.
    ''' </summary>
    Friend Shared Function CheckRFiD(ByVal strRFiDData As String) As Boolean
        Dim SQuery As String
        Dim blnFound As Boolean = False
        SQuery = "SELECT fldKnockingBoxID FROM KNOCKINGBOX " & _
                 "WHERE (fldKnockingBoxRFID = @fldKnockingBoxRFID)"

        Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
            Dim scmdCmd As New SqlCommand(SQuery, scConn)
            scConn.Open()
            Dim MyReader As SqlClient.SqlDataReader
            With scmdCmd
                ' The RFID is passed as a parameter instead of being written into the SQL text.
                .Parameters.AddWithValue("@fldKnockingBoxRFID", strRFiDData)
            End With
            MyReader = scmdCmd.ExecuteReader()
            While MyReader.Read
                blnFound = True
            End While
            MyReader.Close()
            scConn.Close()
        End Using
        Return blnFound
    End Function

    Friend Shared Function GetDataSetDisplay() As DataSet
        Dim SQuery As String
        Dim DsData As New DataSet

        ' Returns only today's rows, newest first, capped at 1000. Only four columns are selected,
        ' so this result cannot stand in for GetRecord's full rows.
        SQuery = "SELECT TOP (1000) fldKnockingBoxRFID, fldNLISTestingAction, fldNLISTestingInstructions, fldKnockingBoxDateTime " & _
                 "FROM KNOCKINGBOX " & _
                 "WHERE (fldKnockingBoxDateTime BETWEEN CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd") & " 00:00:00', 102) " & _
                 "AND CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd") & " 23:59:59', 102)) ORDER BY fldKnockingBoxDateTime DESC"

        Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
            Dim scmdCmd As New SqlCommand(SQuery, scConn)
            scConn.Open()
            Dim sdaData As New SqlDataAdapter(scmdCmd)
            ' The connection is already open here, so Fill leaves it open, and the next line
            ' closes it.
            sdaData.Fill(DsData, "KNOCKINGBOX")
            scConn.Close()
        End Using

        Return DsData
    End Function

#End Region


End Class
