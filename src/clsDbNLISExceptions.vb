Option Explicit On
Option Strict On

Imports System.Data.SqlClient

''' <summary>
''' Data access for the NLISExceptions table. Every member is Shared. Each operation comes in three
''' forms: one opens and closes its own connection from g_strConnectionString, one uses a connection
''' the caller supplies, and one uses a connection plus a transaction the caller supplies. Every
''' failure except a thread abort comes back as an ApplicationException.
''' </summary>
Friend NotInheritable Class clsDbNLISExceptions

#Region " Constructors & Destructors "

#Region " New - public sub New() "

    ''' <summary>
    ''' The class has only Shared members, so an instance carries no state.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#End Region

#Region " Private Member Functions "

    ''' <summary>
    ''' Inserts one row on a connection of its own and returns the identity value the server
    ''' assigned. fldNLISExceptionID is not in the column list, so the server supplies it.
    ''' </summary>
    Friend Shared Function Insert(ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date) As Long
        ' Adds a record to the table using specified values
        ' Return Value : Added Record ID 

        Dim strInsertSQL As String

        ' Holds the ID read back after the insert. If the insert or the read fails, the method
        ' throws instead of returning.
        Dim lngNewID As Long

        ' The SQL text is built before the connection is opened, so the connection is held only
        ' while the commands run.
        Try
            ' The insert SQL string
            '
            strInsertSQL = "INSERT INTO [NLISExceptions] " & _
                "([fldNLISExceptionType], [fldNLISExceptionNLISID], [fldNLISExceptionRFID], [fldNLISExceptionStatusCode], [fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate]) " & _
                "VALUES " & _
                "(@fldNLISExceptionType, @fldNLISExceptionNLISID, @fldNLISExceptionRFID, @fldNLISExceptionStatusCode, @fldNLISExceptionProgramCode, " & _
                "@fldNLISExceptionDate)"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create Insert command
                '
                Using scCommand As New SqlCommand(strInsertSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    ' No size is given, so each VarChar parameter takes the length of the value it
                    ' is given. A string argument of Nothing leaves the parameter without a value,
                    ' and the server rejects the statement as missing that parameter.
                    scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    ' SqlDbType.DateTime has a narrower range than Date. An unset Date
                    ' (Date.MinValue) falls below that range and fails when the command runs.
                    scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                    ' Run the insert command
                    '
                    scCommand.ExecuteNonQuery()

                End Using

                ' Get the ID of the record inserted
                '
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

                    ' SELECT @@Identity runs on the same open connection right after the INSERT
                    ' because SQL Server keeps the value per session; a new connection would not
                    ' see this insert. ExecuteScalar returns it as a numeric value, so CType
                    ' converts it to Long.
                    lngNewID = CType(scCommand.ExecuteScalar, Long)

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort is rethrown unchanged, not wrapped, so it is not reported as a
            ' database error. This Catch must stay ahead of Catch ex As Exception, which would
            ' otherwise catch it first.
            Throw

        Catch ex As Exception

            ' Wraps every other failure and keeps the original exception as InnerException; a
            ' caller that needs the SqlException and its error number must look there. End Using
            ' has already closed the connection by the time this runs.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' The ID is returned only after the connection has been closed.
        Return lngNewID

    End Function

    ''' <summary>
    ''' Inserts one row with an ID chosen by the caller, on a connection of its own. No identity
    ''' value is read back; the stored ID is the one passed in.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date)
        ' Adds a record to the table using specified values

        Dim strInsertSQL As String

        ' Any failure, including a rejected ID, is wrapped by the Catch below as an
        ' ApplicationException.
        Try
            ' The insert SQL string
            '
            strInsertSQL = "INSERT INTO [NLISExceptions] " & _
                "([fldNLISExceptionID], [fldNLISExceptionType], [fldNLISExceptionNLISID], [fldNLISExceptionRFID], [fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], [fldNLISExceptionDate]) " & _
                "VALUES " & _
                "(@fldNLISExceptionID, @fldNLISExceptionType, @fldNLISExceptionNLISID, @fldNLISExceptionRFID, @fldNLISExceptionStatusCode, " & _
                "@fldNLISExceptionProgramCode, @fldNLISExceptionDate)"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create Insert command
                '
                Using scCommand As New SqlCommand(strInsertSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    ' The ID parameter above is BigInt to match the Long argument. The remaining
                    ' parameters follow the same rules as in the auto-ID Insert.
                    scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    ' An unset Date is below the range SqlDbType.DateTime can hold and fails when
                    ' the command runs.
                    scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                    ' Run the insert command
                    '
                    scCommand.ExecuteNonQuery()

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort is rethrown unchanged so it is not turned into a database error.
            Throw

        Catch ex As Exception

            ' The original exception stays available as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Inserts one row on the caller's connection and returns the new identity value. The
    ''' connection must already be open, because ExecuteNonQuery does not open it. It is left open
    ''' afterwards; the caller owns it.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date) As Long
        ' Adds a record to the table using specified values
        ' Return Value : Added Record ID 

        Dim strInsertSQL As String

        ' Receives the identity value read on the same connection right after the insert.
        Dim lngNewID As Long

        Try
            ' The insert SQL string
            '
            strInsertSQL = "INSERT INTO [NLISExceptions] " & _
                "([fldNLISExceptionType], [fldNLISExceptionNLISID], [fldNLISExceptionRFID], [fldNLISExceptionStatusCode], [fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate]) " & _
                "VALUES " & _
                "(@fldNLISExceptionType, @fldNLISExceptionNLISID, @fldNLISExceptionRFID, @fldNLISExceptionStatusCode, @fldNLISExceptionProgramCode, " & _
                "@fldNLISExceptionDate)"

            ' Create Insert command
            '
            Using scCommand As New SqlCommand(strInsertSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                ' A string argument of Nothing leaves its parameter without a value, and the
                ' statement is rejected.
                scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                ' Run the insert command
                '
                scCommand.ExecuteNonQuery()

            End Using

            ' Get the ID of the record inserted
            '
            Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)

                ' The read must stay on scConnection; @@Identity is per session, so another
                ' connection would not see this insert.
                lngNewID = CType(scCommand.ExecuteScalar, Long)

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The caller's connection is not closed here, even on failure.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' This is the value read back from @@Identity, converted to Long.
        Return lngNewID

    End Function

    ''' <summary>
    ''' Inserts a row with a caller-chosen ID on the caller's open connection. Nothing is read back,
    ''' and the connection is left open.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date)
        ' Adds a record to the table using specified values

        Dim strInsertSQL As String

        Try
            ' The insert SQL string
            '
            strInsertSQL = "INSERT INTO [NLISExceptions] " & _
                "([fldNLISExceptionID], [fldNLISExceptionType], [fldNLISExceptionNLISID], [fldNLISExceptionRFID], [fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], [fldNLISExceptionDate]) " & _
                "VALUES " & _
                "(@fldNLISExceptionID, @fldNLISExceptionType, @fldNLISExceptionNLISID, @fldNLISExceptionRFID, @fldNLISExceptionStatusCode, " & _
                "@fldNLISExceptionProgramCode, @fldNLISExceptionDate)"

            ' Create Insert command
            '
            Using scCommand As New SqlCommand(strInsertSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                ' Values are bound by parameter name, so the order of these Add calls does not
                ' have to match the column order in the SQL.
                scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                ' Run the insert command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The connection stays open for the caller to close.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date) As Long
        ' Adds a record to the table using specified values
        ' Return Value : Added Record ID 

        Dim strInsertSQL As String

        Dim lngNewID As Long

        Try
            ' The insert SQL string
            '
            strInsertSQL = "INSERT INTO [NLISExceptions] " & _
                "([fldNLISExceptionType], [fldNLISExceptionNLISID], [fldNLISExceptionRFID], [fldNLISExceptionStatusCode], [fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate]) " & _
                "VALUES " & _
                "(@fldNLISExceptionType, @fldNLISExceptionNLISID, @fldNLISExceptionRFID, @fldNLISExceptionStatusCode, @fldNLISExceptionProgramCode, " & _
                "@fldNLISExceptionDate)"

            ' Create Insert command
            '
            Using scCommand As New SqlCommand(strInsertSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                ' A string argument of Nothing leaves its parameter without a value, and the
                ' statement is rejected.
                scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                ' Run the insert command
                '
                scCommand.ExecuteNonQuery()

            End Using

            ' Get the ID of the record inserted
            '
            Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)

                ' This read needs stTransaction as well; a command without it on a connection with
                ' a pending transaction throws before it runs.
                lngNewID = CType(scCommand.ExecuteScalar, Long)

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped. The transaction is neither rolled back nor
            ' committed here.
            Throw

        Catch ex As Exception

            ' On failure the caller decides whether to roll back stTransaction.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' The row behind this ID exists only once the caller commits.
        Return lngNewID

    End Function

    ''' <summary>
    ''' Inserts a row with a caller-chosen ID inside the caller's transaction. Until the caller
    ''' commits, the row is visible only through that transaction.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date)
        ' Adds a record to the table using specified values

        Dim strInsertSQL As String

        Try
            ' The insert SQL string
            '
            strInsertSQL = "INSERT INTO [NLISExceptions] " & _
                "([fldNLISExceptionID], [fldNLISExceptionType], [fldNLISExceptionNLISID], [fldNLISExceptionRFID], [fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], [fldNLISExceptionDate]) " & _
                "VALUES " & _
                "(@fldNLISExceptionID, @fldNLISExceptionType, @fldNLISExceptionNLISID, @fldNLISExceptionRFID, @fldNLISExceptionStatusCode, " & _
                "@fldNLISExceptionProgramCode, @fldNLISExceptionDate)"

            ' Create Insert command
            '
            Using scCommand As New SqlCommand(strInsertSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                ' Every parameter is bound by name, so the order of these Add calls does not
                ' matter.
                scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                ' Run the insert command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The transaction is left for the caller to roll back or commit.
            Throw New ApplicationException("clsDbNLISExceptions.Insert: Error inserting record to table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Overwrites all five data columns of the row with the given ID, on a connection of its own.
    ''' An ID with no matching row changes nothing and raises no error, because the affected row
    ''' count is not read.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date)
        ' Updates record in table with new values where ID is as specified

        Dim strUpdateSQL As String

        ' Every column is rewritten, so a caller that changes one field must pass the current
        ' values of all the others.
        Try
            ' Update command SQL
            '
            strUpdateSQL = "UPDATE [NLISExceptions] SET " & _
                "[fldNLISExceptionType] = @fldNLISExceptionType, " & _
                "[fldNLISExceptionNLISID] = @fldNLISExceptionNLISID, " & _
                "[fldNLISExceptionRFID] = @fldNLISExceptionRFID, " & _
                "[fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode, " & _
                "[fldNLISExceptionProgramCode] = @fldNLISExceptionProgramCode, " & _
                "[fldNLISExceptionDate] = @fldNLISExceptionDate " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Update command
                '
                Using scCommand As New SqlCommand(strUpdateSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    ' A string argument of Nothing leaves its parameter without a value, and the
                    ' statement is rejected.
                    scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                    scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                    scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                    scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                    scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                    ' An unset Date is outside the range SqlDbType.DateTime can hold and fails
                    ' when the command runs.
                    scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                    ' Execute the Update command
                    '
                    scCommand.ExecuteNonQuery()

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The original exception stays available as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    Friend Shared Sub Update(ByVal lngfldNLISExceptionID As Long, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' Updates record in table with new values where ID is as specified

        Dim strUpdateSQL As String
        ' Holds one "[column] = @name" piece per parameter; the pieces are joined with ", " to
        ' form the SET list.
        Dim lstSQL As New List(Of String)

        ' The SET list is built before the connection is opened, so a badly named parameter fails
        ' without touching the server.
        Try
            ' Update command SQL
            '
            For Each spParam As SqlParameter In aspParams

                ' The name is used twice, once with "@" removed as the column and once whole as
                ' the placeholder. It must start with "@" so the placeholder is a variable and not
                ' a column reference.
                If Not spParam.ParameterName.StartsWith("@") Then
                    ' This is raised inside the Try, so it reaches the caller wrapped by the Catch
                    ' below.
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' The column name is the parameter name without its leading "@", so
                ' "@fldNLISExceptionType" becomes "[fldNLISExceptionType] =
                ' @fldNLISExceptionType". Only the named columns are set, and every other column
                ' keeps its stored value.
                lstSQL.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Example: a single parameter "@fldNLISExceptionStatusCode" gives "UPDATE
            ' [NLISExceptions] SET [fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode
            ' WHERE [fldNLISExceptionID] = @fldNLISExceptionID". With no parameters the SET list
            ' is empty and the server rejects the statement.
            strUpdateSQL = "UPDATE [NLISExceptions] SET " & String.Join(", ", lstSQL.ToArray) & " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Update command
                '
                Using scCommand As New SqlCommand(strUpdateSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                    ' AddRange attaches the caller's own SqlParameter objects to this command. A
                    ' SqlParameter can belong to only one parameter collection at a time, so
                    ' objects passed to one call cannot be passed to another call; build new ones
                    ' each time.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Execute the Update command
                    '
                    scCommand.ExecuteNonQuery()

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' A rejected column name reaches the caller here as an ApplicationException whose
            ' InnerException is the SqlException.
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Overwrites all five data columns on the caller's connection, which must already be open and
    ''' is left open. An ID with no matching row changes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date)
        ' Updates record in table with new values where ID is as specified

        Dim strUpdateSQL As String

        Try
            ' Update command SQL
            '
            strUpdateSQL = "UPDATE [NLISExceptions] SET " & _
                "[fldNLISExceptionType] = @fldNLISExceptionType, " & _
                "[fldNLISExceptionNLISID] = @fldNLISExceptionNLISID, " & _
                "[fldNLISExceptionRFID] = @fldNLISExceptionRFID, " & _
                "[fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode, " & _
                "[fldNLISExceptionProgramCode] = @fldNLISExceptionProgramCode, " & _
                "[fldNLISExceptionDate] = @fldNLISExceptionDate " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Update command
            '
            Using scCommand As New SqlCommand(strUpdateSQL, scConnection)
                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                ' A string argument of Nothing leaves its parameter without a value, and the
                ' statement is rejected.
                scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                ' Execute the Update command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The caller's connection is not closed on failure.
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' Updates record in table with new values where ID is as specified

        Dim strUpdateSQL As String
        ' Holds one "[column] = @name" piece per parameter for the SET list.
        Dim lstSQL As New List(Of String)

        Try
            ' Update command SQL
            '
            For Each spParam As SqlParameter In aspParams

                ' The placeholder keeps the whole name, so the name must begin with "@" to be a
                ' variable.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' TrimStart removes only the leading "@": "@fldNLISExceptionDate" becomes
                ' "[fldNLISExceptionDate] = @fldNLISExceptionDate".
                lstSQL.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)

            Next

            ' An empty parameter list leaves nothing after SET, and the server rejects the
            ' statement.
            strUpdateSQL = "UPDATE [NLISExceptions] SET " & String.Join(", ", lstSQL.ToArray) & " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Update command
            '
            Using scCommand As New SqlCommand(strUpdateSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                ' The caller's SqlParameter objects join this command's collection, so they cannot
                ' be reused in a later call.
                scCommand.Parameters.AddRange(aspParams)

                ' Execute the Update command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The caller's connection stays open.
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Overwrites all five data columns inside the caller's transaction. The change is undone if
    ''' the caller rolls back.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long, ByVal strfldNLISExceptionType As String, ByVal strfldNLISExceptionNLISID As String, ByVal strfldNLISExceptionRFID As String, ByVal strfldNLISExceptionStatusCode As String, ByVal strfldNLISExceptionProgramCode As String, ByVal dtfldNLISExceptionDate As Date)
        ' Updates record in table with new values where ID is as specified

        Dim strUpdateSQL As String

        Try
            ' Update command SQL
            '
            strUpdateSQL = "UPDATE [NLISExceptions] SET " & _
                "[fldNLISExceptionType] = @fldNLISExceptionType, " & _
                "[fldNLISExceptionNLISID] = @fldNLISExceptionNLISID, " & _
                "[fldNLISExceptionRFID] = @fldNLISExceptionRFID, " & _
                "[fldNLISExceptionStatusCode] = @fldNLISExceptionStatusCode, " & _
                "[fldNLISExceptionProgramCode] = @fldNLISExceptionProgramCode, " & _
                "[fldNLISExceptionDate] = @fldNLISExceptionDate " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Update command
            '
            Using scCommand As New SqlCommand(strUpdateSQL, scConnection, stTransaction)
                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                ' A string argument of Nothing leaves its parameter without a value, and the
                ' statement is rejected.
                scCommand.Parameters.Add("@fldNLISExceptionType", SqlDbType.VarChar).Value = strfldNLISExceptionType
                scCommand.Parameters.Add("@fldNLISExceptionNLISID", SqlDbType.VarChar).Value = strfldNLISExceptionNLISID
                scCommand.Parameters.Add("@fldNLISExceptionRFID", SqlDbType.VarChar).Value = strfldNLISExceptionRFID
                scCommand.Parameters.Add("@fldNLISExceptionStatusCode", SqlDbType.VarChar).Value = strfldNLISExceptionStatusCode
                scCommand.Parameters.Add("@fldNLISExceptionProgramCode", SqlDbType.VarChar).Value = strfldNLISExceptionProgramCode
                scCommand.Parameters.Add("@fldNLISExceptionDate", SqlDbType.DateTime).Value = dtfldNLISExceptionDate

                ' Execute the Update command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The transaction is left for the caller to roll back or commit.
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' Updates record in table with new values where ID is as specified

        Dim strUpdateSQL As String
        ' Holds one "[column] = @name" piece per parameter for the SET list.
        Dim lstSQL As New List(Of String)

        Try
            ' Update command SQL
            '
            For Each spParam As SqlParameter In aspParams

                ' The placeholder keeps the whole name, so the name must begin with "@".
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Example: "@fldNLISExceptionProgramCode" becomes "[fldNLISExceptionProgramCode] =
                ' @fldNLISExceptionProgramCode".
                lstSQL.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)

            Next

            ' With no parameters the statement has nothing after SET and is rejected.
            strUpdateSQL = "UPDATE [NLISExceptions] SET " & String.Join(", ", lstSQL.ToArray) & " WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Update command
            '
            Using scCommand As New SqlCommand(strUpdateSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.Add("@fldNLISExceptionID", SqlDbType.BigInt).Value = lngfldNLISExceptionID
                ' The caller's SqlParameter objects join this command's collection, so they cannot
                ' be reused in a later call.
                scCommand.Parameters.AddRange(aspParams)

                ' Execute the Update command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The caller decides whether to roll back after this is thrown.
            Throw New ApplicationException("clsDbNLISExceptions.Update: Error updating record in table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Reads the whole table on a connection of its own and returns only its first row. With no
    ''' WHERE and no ORDER BY the server fixes no order, so which row comes first is not defined.
    ''' </summary>
    Friend Shared Function GetDataRow() As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        ' Stays Nothing when the table is empty, and Nothing is what the caller then gets.
        Dim drReturn As DataRow

        ' All rows are fetched into the DataTable even though only one is kept.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        Using dtAdapter As New DataTable("NLISExceptions")

                            ' Populate the data table
                            '
                            daAdapter.Fill(dtAdapter)

                            ' Get the row to return
                            '
                            If dtAdapter.Rows.Count > 0 Then
                                ' Only the first row is kept; any others are dropped.
                                drReturn = dtAdapter.Rows(0)
                            End If

                        End Using

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            ' A thread abort passes through unwrapped.
            Throw

        Catch ex As Exception

            ' The original exception stays available as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' Returns Nothing when no row was found, so callers must check before reading fields.
        Return drReturn

    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter, using "=", on a connection of its own. If
    ''' several rows match, the server fixes no order among them. With no parameters it behaves like
    ''' GetDataRow().
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        ' Stays Nothing when no row matches, and Nothing is returned.
        Dim drReturn As DataRow
        ' Holds one "[column] = @name" condition per parameter.
        Dim lstSQL As New List(Of String)

        ' The WHERE clause is built before the connection is opened.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                ' The placeholder keeps the whole name, so the name must begin with "@".
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Trim removes "@" from both ends of the name, so "@fldNLISExceptionRFID" selects
                ' on [fldNLISExceptionRFID]. Conditions are joined with " AND ", so every one of
                ' them must hold. A Value of DBNull.Value gives "= @name", and under SQL Server's
                ' default ANSI_NULLS setting "=" never matches NULL, so that condition selects no
                ' rows.
                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        Using dtAdapter As New DataTable("NLISExceptions")

                            ' Populate the data table
                            '
                            daAdapter.Fill(dtAdapter)

                            ' Get the row to return
                            '
                            If dtAdapter.Rows.Count > 0 Then
                                ' Only the first matching row is returned.
                                drReturn = dtAdapter.Rows(0)
                            End If

                        End Using

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' A parameter naming a column that does not exist reaches the caller here, with the
            ' SqlException as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' Returns Nothing when no row matches.
        Return drReturn

    End Function

    ''' <summary>
    ''' Like GetDataRow with parameters, except String values are matched with LIKE. Returns the
    ''' first matching row, or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        ' Stays Nothing when no row matches.
        Dim drReturn As DataRow
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                ' The placeholder keeps the whole name, so the name must begin with "@".
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Only a Value whose runtime type is String is matched with LIKE, so the caller
                ' decides the wildcards: "AB%" matches every value starting with AB, "_" stands
                ' for any one character, and a value with no wildcard matches as plain equality. A
                ' literal % or _ has to be written as [%] or [_]. Long, Date and DBNull values
                ' fall through to "=".
                If TypeOf (spParam.Value) Is String Then
                    ' The value is sent as a parameter, so wildcards inside it act as patterns but
                    ' cannot change the statement.
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    ' Non-string values, including DBNull, are compared with "=".
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        Using dtAdapter As New DataTable("NLISExceptions")

                            ' Populate the data table
                            '
                            daAdapter.Fill(dtAdapter)

                            ' Get the row to return
                            '
                            If dtAdapter.Rows.Count > 0 Then
                                ' Only the first match is kept; a broad pattern can match many
                                ' rows.
                                drReturn = dtAdapter.Rows(0)
                            End If

                        End Using

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The message names GetDataRow even though this is GetDataRowLike.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns the row with the given ID, or Nothing, on a connection of its own.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldNLISExceptionID As Long) As DataRow
        ' Get a record by it's ID

        Dim strSelectSQL As String       ' The select SQL string

        ' Stays Nothing when no row has this ID.
        Dim drReturn As DataRow                  ' Data Row of the record found

        ' AddWithValue infers BigInt from the Long argument, the same type the Insert and Update
        ' methods use for the ID.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        Using dtAdapter As New DataTable("NLISExceptions")

                            ' Populate the data table
                            '
                            daAdapter.Fill(dtAdapter)

                            ' Get the row to return
                            '
                            If dtAdapter.Rows.Count > 0 Then
                                ' Only the first row is kept if more than one row has the ID.
                                drReturn = dtAdapter.Rows(0)
                            End If

                        End Using

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The original exception stays available as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' Returns Nothing when the ID is not found.
        Return drReturn

    End Function

    ''' <summary>
    ''' Returns every row in a new DataTable named NLISExceptions, on a connection of its own. An
    ''' empty table still comes back with its columns.
    ''' </summary>
    Friend Shared Function GetDataTable() As DataTable
        ' Get a data table of all records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        ' Created inside the Using blocks but not disposed, so the caller owns the returned table.
        Dim dtReturn As DataTable           ' The returning Data Table

        ' The whole table is loaded into memory.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The original exception stays available as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' Never Nothing on a normal return; a failure throws instead.
        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row sorted by strOrderBy, on a connection of its own.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As DataTable
        ' Get a data table of all records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        ' The caller owns the returned table.
        Dim dtReturn As DataTable           ' The returning Data Table

        ' ValidateOrderBy runs while the SQL string is built; a rejected sort throws before the
        ' connection opens.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' A rejected ORDER BY and a server error both come back as an ApplicationException.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row matching all the parameters, using "=". With no parameters every row comes
    ''' back.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        ' The caller owns the returned table.
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Example: "@fldNLISExceptionType" becomes "[fldNLISExceptionType] =
                ' @fldNLISExceptionType"; several such conditions are joined with " AND ".
                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The original exception stays available as InnerException.
            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' An empty result still returns a table with its columns.
        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns matching rows sorted by strOrderBy. strOrderBy comes first, so any SqlParameter
    ''' arguments fill the ParamArray.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Each parameter becomes one "[column] = @name" condition.
                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY is appended after WHERE because T-SQL requires it to come last; moving this
            ' line above the WHERE step would break the statement.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns all rows matching every parameter; String values use LIKE and others use "=".
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' The choice is made on the runtime type of Value, not on SqlDbType, so a VarChar
                ' parameter holding DBNull is compared with "=".
                If TypeOf (spParam.Value) Is String Then
                    ' Wildcards in the value act as patterns: "A%" matches values starting with A.
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' LIKE-based filtering as in GetDataTableLike, with the result sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' String values use LIKE, and everything else uses "=".
                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY must follow WHERE, so it is appended last.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns a DataTable holding the row with the given ID, or an empty table when there is none.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal lngfldNLISExceptionID As Long) As DataTable
        ' Get a record by it's ID
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String       ' The select SQL string

        ' The caller owns the returned table.
        Dim dtReturn As DataTable                ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' An ID that is not found gives a table with no rows, not Nothing.
        Return dtReturn

    End Function

    ''' <summary>
    ''' Same as GetDataTable(Long) with the result sorted by strOrderBy. The sort matters only when
    ''' more than one row has the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldNLISExceptionID As Long) As DataTable
        ' Get a record by it's ID
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String       ' The select SQL string

        Dim dtReturn As DataTable                ' The returning Data Table

        ' The ORDER BY text is checked while the SQL string is built, before any connection is
        ' opened.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Create a data adapter to retrieve the data
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data table
                        '
                        dtReturn = New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtReturn)

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row in a new DataSet. Fill names the table inside it NLISExceptions, so
    ''' callers read ds.Tables("NLISExceptions").
    ''' </summary>
    Friend Shared Function GetDataSet() As DataSet
        ' Get a data set of all records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        ' The caller owns the returned DataSet.
        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        ' Never Nothing on a normal return; a failure throws instead.
        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns every row in a DataSet, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As DataSet
        ' Get a data set of all records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        ' A rejected sort throws here, before the connection opens.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the rows matching all the parameters, using "=", as table NLISExceptions in a new
    ''' DataSet.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Conditions are joined with " AND ". With no parameters every row comes back.
                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows in a DataSet, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY goes after any WHERE clause, so it is appended last.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows in a DataSet; String values use LIKE and others use "=".
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Only String values get LIKE, so the caller supplies any % or _ wildcards.
                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' LIKE-based filtering with the result sorted by strOrderBy, returned in a DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY must come after WHERE.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the row with the given ID in a DataSet; the table is empty when the ID is not found.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Same as GetDataSet(Long) with the result sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        ' The ORDER BY text is checked before the connection opens.
        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSet(Long); only the method named in the error message
    ''' differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            ' The message names GetRecord, which tells this path apart from GetDataSet.
            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSet with parameters: "=" conditions joined with AND, with
    ''' every row returned when there are no parameters.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get the records matching the parameters
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Example: "@fldNLISExceptionNLISID" becomes "[fldNLISExceptionNLISID] =
                ' @fldNLISExceptionNLISID".
                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSetLike; String values use LIKE.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get the records matching the parameters
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' The choice between LIKE and "=" depends only on whether Value is a String.
                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Select command
                '
                Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create a data adapter to retreive this record
                    '
                    Using daAdapter As New SqlDataAdapter(scCommand)

                        ' Create a data set
                        '
                        dsReturn = New DataSet
                        ' Populate the data set
                        '
                        daAdapter.Fill(dsReturn, "NLISExceptions")

                    End Using

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Uses the caller's connection. SqlDataAdapter.Fill opens a closed connection for the read and
    ''' closes it again, and leaves an open one open, so this overload works either way and never
    ''' closes a connection the caller opened.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        Dim drReturn As DataRow

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            ' The first row of the whole table is returned; with no ORDER BY,
                            ' which row that is is not defined.
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter, on the caller's connection. A closed
    ''' connection is opened and closed again by Fill.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        Dim drReturn As DataRow
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Each parameter becomes one "[column] = @name" condition, joined with AND.
                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            ' Only the first match is kept; the result is Nothing when nothing
                            ' matches.
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Like GetDataRow on the caller's connection, but String values are matched with LIKE.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        Dim drReturn As DataRow
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Only String values get LIKE; all other values use "=".
                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns the row with the given ID on the caller's connection, or Nothing when there is none.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long) As DataRow
        ' Get a record by it's ID
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String       ' The select SQL string

        Dim drReturn As DataRow                  ' Data Row of the record found

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            ' Only the first row is kept if several have this ID.
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns every row on the caller's connection. Fill leaves an open connection open and closes
    ''' one it had to open itself.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As DataTable
        ' Get a data table of all records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        ' The caller owns the returned table.
        Dim dtReturn As DataTable           ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row sorted by strOrderBy, on the caller's connection. strOrderBy is checked
    ''' before the command is created.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As DataTable
        ' Get a data table of all records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the rows matching all the parameters, using "=", on the caller's connection. With no
    ''' parameters every row comes back.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows sorted by strOrderBy, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY must follow WHERE, so it is appended last.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows on the caller's connection; String values use LIKE and others use
    ''' "=".
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' Only String values get LIKE, so wildcards come from the caller's values.
                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' LIKE-based filtering on the caller's connection, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY is appended after WHERE, as T-SQL requires.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns a DataTable with the row for the ID, on the caller's connection; the table is empty
    ''' when the ID is not found.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long) As DataTable
        ' Get a record by it's ID
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String       ' The select SQL string

        Dim dtReturn As DataTable                ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Same as GetDataTable(connection, ID) with the result sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long) As DataTable
        ' Get a record by it's ID
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String       ' The select SQL string

        Dim dtReturn As DataTable                ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row as table NLISExceptions in a new DataSet, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As DataSet
        ' Get a data set of all records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns every row in a DataSet sorted by strOrderBy, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As DataSet
        ' Get a data set of all records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the rows matching all the parameters, using "=", in a DataSet on the caller's
    ''' connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows in a DataSet sorted by strOrderBy, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY must come after WHERE.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows in a DataSet on the caller's connection; String values use LIKE.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                ' The choice between LIKE and "=" depends on the runtime type of Value.
                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' LIKE-based filtering in a DataSet on the caller's connection, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY is appended last, after any WHERE.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the row for the ID as table NLISExceptions in a DataSet, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Same as GetDataSet(connection, ID) with the result sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSet(connection, ID); only the error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSet(connection, parameters).
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get the records matching the parameters
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSetLike(connection, parameters).
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get the records matching the parameters
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the first row of the whole table, read inside the caller's transaction, so rows the
    ''' transaction has not yet committed are included.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        Dim drReturn As DataRow

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            ' With no ORDER BY, which row comes first is not defined.
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter, read inside the caller's transaction. The
    ''' command must carry stTransaction, or it throws on a connection with a pending transaction.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        Dim drReturn As DataRow
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Like GetDataRow inside the caller's transaction, but String values are matched with LIKE.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataRow
        ' Get a data row as a data table
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String
        Dim drReturn As DataRow
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns the row for the ID, read inside the caller's transaction, so a row inserted earlier
    ''' in that transaction is found.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long) As DataRow
        ' Get a record by it's ID
        ' Return Value : Data Row of the record found

        Dim strSelectSQL As String       ' The select SQL string

        Dim drReturn As DataRow                  ' Data Row of the record found

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    Using dtAdapter As New DataTable("NLISExceptions")

                        ' Populate the data table
                        '
                        daAdapter.Fill(dtAdapter)

                        ' Get the row to return
                        '
                        If dtAdapter.Rows.Count > 0 Then
                            drReturn = dtAdapter.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataRow: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return drReturn

    End Function

    ''' <summary>
    ''' Returns every row, read inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        ' Get a data table of all records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row sorted by strOrderBy, read inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        ' Get a data table of all records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the rows matching all the parameters, using "=", read inside the caller's
    ''' transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows sorted by strOrderBy, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY must follow WHERE, so it is appended last.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows inside the caller's transaction; String values use LIKE.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' LIKE-based filtering inside the caller's transaction, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataTable
        ' Get a data table of matching records
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String      ' The select SQL string
        Dim dtReturn As DataTable           ' The returning Data Table
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY is appended after WHERE.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns a DataTable with the row for the ID, inside the caller's transaction; the table is
    ''' empty when the ID is not found.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long) As DataTable
        ' Get a record by it's ID
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String       ' The select SQL string

        Dim dtReturn As DataTable                ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Same as GetDataTable(connection, transaction, ID) with the result sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long) As DataTable
        ' Get a record by it's ID
        ' Return Value : Populated Data Table

        Dim strSelectSQL As String       ' The select SQL string

        Dim dtReturn As DataTable                ' The returning Data Table

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retrieve the data
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data table
                    '
                    dtReturn = New DataTable("NLISExceptions")

                    ' Populate the data table
                    '
                    daAdapter.Fill(dtReturn)

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataTable: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dtReturn

    End Function

    ''' <summary>
    ''' Returns every row as table NLISExceptions in a DataSet, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        ' Get a data set of all records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns every row in a DataSet sorted by strOrderBy, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        ' Get a data set of all records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the rows matching all the parameters in a DataSet, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows in a DataSet sorted by strOrderBy, inside the caller's
    ''' transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY must come after WHERE.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the matching rows in a DataSet inside the caller's transaction; String values use
    ''' LIKE.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' LIKE-based filtering in a DataSet inside the caller's transaction, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get a data set of matching records
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' ORDER BY is appended last.
            strSelectSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Returns the row for the ID in a DataSet, inside the caller's transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetDataSet: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSet(connection, transaction, ID); only the error message
    ''' differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long) As DataSet
        ' Get a record by it's ID
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSet(connection, transaction, parameters).
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get the records matching the parameters
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Gives the same result as GetDataSetLike(connection, transaction, parameters).
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As DataSet
        ' Get the records matching the parameters
        ' Return Value : Populated Data Set

        Dim strSelectSQL As String     ' The select SQL string

        Dim dsReturn As DataSet                 ' The returning Data Set
        Dim lstSQL As New List(Of String)

        Try
            ' The select SQL string
            '
            strSelectSQL = "SELECT " & _
                "[fldNLISExceptionID], " & _
                "[fldNLISExceptionType], " & _
                "[fldNLISExceptionNLISID], " & _
                "[fldNLISExceptionRFID], " & _
                "[fldNLISExceptionStatusCode], " & _
                "[fldNLISExceptionProgramCode], " & _
                "[fldNLISExceptionDate] " & _
                "FROM [NLISExceptions]"

            ' Create list of SQL conditions
            '
            For Each spParam As SqlParameter In aspParams

                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If

                If TypeOf (spParam.Value) Is String Then
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                Else
                    lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                End If

            Next

            ' Have conditions?
            '
            If lstSQL.Count > 0 Then
                ' Add parameters to SQL string
                '
                strSelectSQL &= " WHERE " & Join(lstSQL.ToArray, " AND ")
            End If

            ' Create the Select command
            '
            Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddRange(aspParams)

                ' Create a data adapter to retreive this record
                '
                Using daAdapter As New SqlDataAdapter(scCommand)

                    ' Create a data set
                    '
                    dsReturn = New DataSet
                    ' Populate the data set
                    '
                    daAdapter.Fill(dsReturn, "NLISExceptions")

                End Using

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.GetRecord: Error retrieving data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

        Return dsReturn

    End Function

    ''' <summary>
    ''' Deletes the row with the given ID on a connection of its own. An ID with no matching row
    ''' deletes nothing and raises no error, because the affected row count is not read.
    ''' </summary>
    Friend Shared Sub Delete(ByVal lngfldNLISExceptionID As Long)
        ' Deletes record in table where ID is as specified

        Dim strDeleteSQL As String      ' The delete command Command SQL

        ' The WHERE clause always names one ID, so this never deletes more than the rows carrying
        ' that ID.
        Try
            ' The delete SQL string
            '
            strDeleteSQL = "DELETE FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Database connection
            '
            Using scConnection As New SqlConnection(g_strConnectionString)

                ' Open the connection
                '
                scConnection.Open()

                ' Create the Delete command
                '
                Using scCommand As New SqlCommand(strDeleteSQL, scConnection)

                    ' Add Parameters
                    '
                    scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                    ' Execute the Delete command
                    '
                    scCommand.ExecuteNonQuery()

                End Using

                ' Close the connection
                '
                scConnection.Close()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.Delete: Error deleting data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the row with the given ID on the caller's connection, which must already be open
    ''' because ExecuteNonQuery does not open it. The connection is left open.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldNLISExceptionID As Long)
        ' Deletes record in table where ID is as specified

        Dim strDeleteSQL As String      ' The delete command Command SQL

        Try
            ' The delete SQL string
            '
            strDeleteSQL = "DELETE FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Delete command
            '
            Using scCommand As New SqlCommand(strDeleteSQL, scConnection)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Execute the Delete command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.Delete: Error deleting data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the row with the given ID inside the caller's transaction; the row comes back if the
    ''' caller rolls back.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldNLISExceptionID As Long)
        ' Deletes record in table where ID is as specified

        Dim strDeleteSQL As String      ' The delete command Command SQL

        Try
            ' The delete SQL string
            '
            strDeleteSQL = "DELETE FROM [NLISExceptions] " & _
                "WHERE [fldNLISExceptionID] = @fldNLISExceptionID"

            ' Create the Delete command
            '
            Using scCommand As New SqlCommand(strDeleteSQL, scConnection, stTransaction)

                ' Add Parameters
                '
                scCommand.Parameters.AddWithValue("@fldNLISExceptionID", lngfldNLISExceptionID)

                ' Execute the Delete command
                '
                scCommand.ExecuteNonQuery()

            End Using

        Catch exThread As System.Threading.ThreadAbortException

            Throw

        Catch ex As Exception

            Throw New ApplicationException("clsDbNLISExceptions.Delete: Error deleting data from table ""NLISExceptions"": " & ex.Message, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Checks the caller's ORDER BY text before it is pasted into the statement, because an ORDER
    ''' BY list cannot be sent as a parameter. Every Sort method passes its text through here.
    ''' Example: "[fldNLISExceptionDate] DESC, fldNLISExceptionID" passes unchanged, while
    ''' "fldNLISExceptionDate;" fails on the semicolon, as would a quote, a hyphen or a parenthesis.
    ''' Only the shape of the text is checked; an unknown column name passes here and fails when the
    ''' command runs.
    ''' </summary>
    Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
        ' Only column names (with brackets and dots), each with an optional sort direction, separated by commas, may go into the ORDER BY clause

        If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*([\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*)?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' Thrown before any connection is opened, so a rejected ORDER BY never reaches the
            ' server. Every caller runs this inside its own Try, so the caller's Catch ex As
            ' Exception catches it and throws it again wrapped in a second ApplicationException
            ' that names the calling method.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If

        ' Nothing and an empty string both pass the check and come back unchanged. Either one
        ' leaves "ORDER BY " with nothing after it, and the server rejects the statement when it
        ' runs.
        Return strOrderBy

    End Function

#End Region

End Class
