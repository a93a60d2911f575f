' Writes one row to the KNOCKINGBOX table through four Insert overloads that differ in two ways.
' The first is whether they open their own SqlConnection from g_strConnectionString or run on a
' connection the caller supplies. The second is whether the database assigns the key, which is
' read back with SELECT @@Identity and returned as a Long, or the caller passes fldKnockingBoxID
' explicitly. Each overload builds the same parameterized INSERT, maps every Nothing string or
' empty Nullable to DBNull, executes it, and wraps any failure other than ThreadAbortException in
' an ApplicationException naming the table. No state is kept between calls; the only required
' order is that the identity read follows the insert on the same connection.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient


Partial Friend NotInheritable Class clsDbKNOCKINGBOX

    ''' <summary>
    ''' Inserts a row on a connection it opens and disposes itself, leaving fldKnockingBoxID to the
    ''' database, and returns the key that the database generated.
    ''' </summary>
    Friend Shared Function Insert(ByVal strfldKnockingBoxRFID As String, _
    ByVal strfldKnockingBoxSex As String, _
    ByVal shtfldKnockingBoxDentition As Nullable(Of Short), _
    ByVal strfldKnockingBoxEarTag As String, _
    ByVal strfldKnockingBoxNotes As String, _
    ByVal blnfldKnockingBoxProcessed As Boolean, _
    ByVal strfldNLISException As String, _
    ByVal strfldNLISTestingAction As String, _
    ByVal strfldNLISTestingInstructions As String, _
    ByVal dtfldKnockingBoxDateTime As Nullable(Of Date), _
    ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal), ByVal strRFIDRightHook As String, ByVal strRFIDLeftHook As String _
) As Long

        ' The only path to the Return below runs through a successful identity read, because every
        ' failure leaves through the Catch blocks, so the default value of 0 never reaches a
        ' caller.
        Dim lngID As Long

        Try

            ' The column list and the VALUES placeholders pair up by position: 13 columns to 13
            ' placeholders. Adding a column means editing both lists here, adding a matching
            ' parameter, and repeating the change in the other three overloads.
            Dim strsql As String = "INSERT INTO [KNOCKINGBOX] (" & _
                "[fldKnockingBoxRFID], " & _
                "[fldKnockingBoxSex], " & _
                "[fldKnockingBoxDentition], " & _
                "[fldKnockingBoxEarTag], " & _
                "[fldKnockingBoxNotes], " & _
                "[fldKnockingBoxProcessed], " & _
                "[fldNLISException], " & _
                "[fldNLISTestingAction], " & _
                "[fldNLISTestingInstructions], " & _
                "[fldKnockingBoxDateTime], " & _
                "[fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]) VALUES (" & _
                "@fldKnockingBoxRFID, " & _
                "@fldKnockingBoxSex, " & _
                "@fldKnockingBoxDentition, " & _
                "@fldKnockingBoxEarTag, " & _
                "@fldKnockingBoxNotes, " & _
                "@fldKnockingBoxProcessed, " & _
                "@fldNLISException, " & _
                "@fldNLISTestingAction, " & _
                "@fldNLISTestingInstructions, " & _
                "@fldKnockingBoxDateTime, " & _
                "@fldKnockingBoxLiveWgt, @RFIDRightHook, @RFIDLeftHook)"

            ' The Using block disposes the connection even when an exception leaves the block, so
            ' a failed insert still returns the connection instead of leaking it.
            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strsql, scConnection)
                    ' RFID is the only text field set without a Nothing check, so callers must
                    ' pass a string here. SqlClient treats a parameter whose Value is Nothing,
                    ' rather than DBNull, as not supplied and rejects the command, and that error
                    ' reaches the caller wrapped by the general Catch.
                    scCommand.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID

                    ' Only Nothing is turned into NULL: an empty string "" is sent as an empty
                    ' VarChar and stored as such. Every optional text field below follows this
                    ' same pattern.
                    If strfldKnockingBoxSex Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                    End If

                    ' A Nullable with no value becomes NULL. A value such as 4 boxes to the Short
                    ' 4 and is sent as SmallInt 4, and because Short and SmallInt share the range
                    ' -32768 to 32767, the conversion cannot overflow.
                    If shtfldKnockingBoxDentition Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                    End If

                    If strfldKnockingBoxEarTag Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                    End If

                    If strfldKnockingBoxNotes Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                    End If

                    ' The Boolean is always supplied and is never NULL: True is sent as bit 1 and
                    ' False as bit 0.
                    scCommand.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed

                    If strfldNLISException Is Nothing Then
                        scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                    End If

                    If strfldNLISTestingAction Is Nothing Then
                        scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                    End If

                    If strfldNLISTestingInstructions Is Nothing Then
                        scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                    End If

                    ' SqlDbType.DateTime holds a smaller range than .NET Date and rounds to about
                    ' 3.33 milliseconds. A value below its lower bound, such as Date.MinValue,
                    ' fails when the command executes, and the failure is wrapped like any other.
                    If dtfldKnockingBoxDateTime Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                    End If

                    ' No Precision or Scale is set, so SqlClient infers them from the value it
                    ' sends. The server then converts that value to the column's own type, and a
                    ' weight too large for the column fails with an overflow error.
                    If decfldKnockingBoxLiveWgt Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                    End If
                    ' Both hook RFIDs are sent as NVarChar (Unicode), whereas the other text
                    ' fields use VarChar. The branch structure is otherwise the same, with Nothing
                    ' becoming NULL.
                    If strRFIDRightHook Is Nothing Then
                        scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
                    End If
                    If strRFIDLeftHook Is Nothing Then
                        scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
                    End If

                    ' The affected-row count that ExecuteNonQuery returns is ignored. Constraint
                    ' violations and conversion errors surface here as a SqlException.
                    scCommand.ExecuteNonQuery()
                End Using

                ' @@Identity is scoped to the session, so it must run on this same open
                ' connection, after the insert and before Close. On a fresh connection it would
                ' yield NULL. If nothing generated an identity, ExecuteScalar returns DBNull, and
                ' CLng then throws an InvalidCastException that the general Catch wraps.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    lngID = CLng(scCommand.ExecuteScalar)
                End Using

                ' The Using block would close the connection anyway. This explicit call only
                ' closes it sooner on the success path.
                scConnection.Close()

            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' Catch clauses are tested from the top down, so a ThreadAbortException is matched
            ' here first and rethrown unchanged with its original stack, rather than being wrapped
            ' by the handler below.
            Throw
        Catch ex As Exception
            ' Every other failure, including a SqlException or the CLng cast error, is rethrown as
            ' an ApplicationException. Its message begins with the method and table name followed
            ' by the original message, and the original is kept as InnerException. Callers that
            ' need SQL error numbers must inspect InnerException, not the outer exception.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

        ' Reached only after both commands succeed, so lngID holds the value read back from
        ' @@Identity.
        Return lngID

    End Function
    ''' <summary>
    ''' Inserts a row with a key chosen by the caller, sent as fldKnockingBoxID, on a connection
    ''' this method opens and disposes itself. It returns nothing because the caller already knows
    ''' the key. A key value the database refuses surfaces as the wrapped ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldKnockingBoxID As Long, _
                       ByVal strfldKnockingBoxRFID As String, _
                       ByVal strfldKnockingBoxSex As String, _
                       ByVal shtfldKnockingBoxDentition As Nullable(Of Short), _
                       ByVal strfldKnockingBoxEarTag As String, _
                       ByVal strfldKnockingBoxNotes As String, _
                       ByVal blnfldKnockingBoxProcessed As Boolean, _
                       ByVal strfldNLISException As String, _
                       ByVal strfldNLISTestingAction As String, _
                       ByVal strfldNLISTestingInstructions As String, _
                       ByVal dtfldKnockingBoxDateTime As Nullable(Of Date), _
                       ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal), ByVal strRFIDRightHook As String, ByVal strRFIDLeftHook As String _
       )
        Try

            ' The same column list as the generated-key overload with fldKnockingBoxID added
            ' first, giving 14 columns and 14 placeholders that must stay in matching positions.
            Dim strsql As String = "INSERT INTO [KNOCKINGBOX] (" & _
                "[fldKnockingBoxID], " & _
                "[fldKnockingBoxRFID], " & _
                "[fldKnockingBoxSex], " & _
                "[fldKnockingBoxDentition], " & _
                "[fldKnockingBoxEarTag], " & _
                "[fldKnockingBoxNotes], " & _
                "[fldKnockingBoxProcessed], " & _
                "[fldNLISException], " & _
                "[fldNLISTestingAction], " & _
                "[fldNLISTestingInstructions], " & _
                "[fldKnockingBoxDateTime], " & _
                "[fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]) VALUES (" & _
                "@fldKnockingBoxID, " & _
                "@fldKnockingBoxRFID, " & _
                "@fldKnockingBoxSex, " & _
                "@fldKnockingBoxDentition, " & _
                "@fldKnockingBoxEarTag, " & _
                "@fldKnockingBoxNotes, " & _
                "@fldKnockingBoxProcessed, " & _
                "@fldNLISException, " & _
                "@fldNLISTestingAction, " & _
                "@fldNLISTestingInstructions, " & _
                "@fldKnockingBoxDateTime, " & _
                "@fldKnockingBoxLiveWgt, @RFIDRightHook, @RFIDLeftHook)"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strsql, scConnection)
                    ' BigInt spans the same range as Long, so every key value the caller passes
                    ' fits the parameter without conversion.
                    scCommand.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                    ' The same precondition as in the first overload applies: RFID has no Nothing
                    ' check, so callers must supply a string.
                    scCommand.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                    If strfldKnockingBoxSex Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                    End If

                    If shtfldKnockingBoxDentition Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                    End If

                    If strfldKnockingBoxEarTag Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                    End If

                    If strfldKnockingBoxNotes Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                    End If

                    scCommand.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed

                    If strfldNLISException Is Nothing Then
                        scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                    End If

                    If strfldNLISTestingAction Is Nothing Then
                        scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                    End If

                    If strfldNLISTestingInstructions Is Nothing Then
                        scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                    End If

                    If dtfldKnockingBoxDateTime Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                    End If

                    If decfldKnockingBoxLiveWgt Is Nothing Then
                        scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                    End If
                    If strRFIDRightHook Is Nothing Then
                        scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
                    End If
                    If strRFIDLeftHook Is Nothing Then
                        scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
                    End If
                    ' No identity read follows, since this overload does not return a key.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Closes early on success; the enclosing Using still disposes the connection on
                ' the error path.
                scConnection.Close()

            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' Rethrown unwrapped for the same reason as in the first overload: this clause must
            ' stay above the general Exception clause.
            Throw
        Catch ex As Exception
            ' The message text is identical across all four overloads, so it does not tell a
            ' caller which overload failed; only the InnerException and stack trace do.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try
    End Sub
#Region " Overloaded subroutines and functions with SqlConnection param "

    ''' <summary>
    ''' Generated-key insert on a connection the caller owns. The connection must already be open,
    ''' because this method neither opens nor closes it. It stays open afterwards, which lets a
    ''' caller run several inserts or other work on one connection.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, _
       ByVal strfldKnockingBoxRFID As String, _
       ByVal strfldKnockingBoxSex As String, _
       ByVal shtfldKnockingBoxDentition As Nullable(Of Short), _
       ByVal strfldKnockingBoxEarTag As String, _
       ByVal strfldKnockingBoxNotes As String, _
       ByVal blnfldKnockingBoxProcessed As Boolean, _
       ByVal strfldNLISException As String, _
       ByVal strfldNLISTestingAction As String, _
       ByVal strfldNLISTestingInstructions As String, _
       ByVal dtfldKnockingBoxDateTime As Nullable(Of Date), _
       ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal), ByVal strRFIDRightHook As String, ByVal strRFIDLeftHook As String _
   ) As Long

        ' As in the first overload, lngID is returned only after a successful identity read,
        ' because every failure leaves through the Catch blocks.
        Dim lngID As Long

        Try

            ' Identical SQL to the first overload, with 13 columns and 13 placeholders. Keep the
            ' two in step when the table changes.
            Dim strsql As String = "INSERT INTO [KNOCKINGBOX] (" & _
                "[fldKnockingBoxRFID], " & _
                "[fldKnockingBoxSex], " & _
                "[fldKnockingBoxDentition], " & _
                "[fldKnockingBoxEarTag], " & _
                "[fldKnockingBoxNotes], " & _
                "[fldKnockingBoxProcessed], " & _
                "[fldNLISException], " & _
                "[fldNLISTestingAction], " & _
                "[fldNLISTestingInstructions], " & _
                "[fldKnockingBoxDateTime], " & _
                "[fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]) VALUES (" & _
                "@fldKnockingBoxRFID, " & _
                "@fldKnockingBoxSex, " & _
                "@fldKnockingBoxDentition, " & _
                "@fldKnockingBoxEarTag, " & _
                "@fldKnockingBoxNotes, " & _
                "@fldKnockingBoxProcessed, " & _
                "@fldNLISException, " & _
                "@fldNLISTestingAction, " & _
                "@fldNLISTestingInstructions, " & _
                "@fldKnockingBoxDateTime, " & _
                "@fldKnockingBoxLiveWgt, @RFIDRightHook, @RFIDLeftHook)"

            ' Neither command here is given a SqlTransaction. The caller's connection therefore
            ' must not have a pending local transaction, because SqlClient refuses commands that
            ' omit the connection's open transaction.
            Using scCommand As New SqlCommand(strsql, scConnection)
                ' The caller must pass a non-Nothing RFID here as well, because no DBNull
                ' substitution is done for it.
                scCommand.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID

                ' The same Nothing-to-DBNull mapping as in the first overload; empty strings are
                ' still stored as empty strings.
                If strfldKnockingBoxSex Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If

                ' An empty Nullable goes in as NULL; otherwise the Short value is sent as a
                ' SmallInt.
                If shtfldKnockingBoxDentition Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If

                If strfldKnockingBoxEarTag Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If

                If strfldKnockingBoxNotes Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If

                ' Always sent as 1 or 0, never NULL.
                scCommand.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed

                If strfldNLISException Is Nothing Then
                    scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If

                If strfldNLISTestingAction Is Nothing Then
                    scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If

                If strfldNLISTestingInstructions Is Nothing Then
                    scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If

                ' Subject to the same SQL datetime range and rounding rules as in the first
                ' overload.
                If dtfldKnockingBoxDateTime Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If

                ' Precision and scale are inferred from the value, and the column's own definition
                ' decides whether that value fits.
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If

                ' Both hook values use NVarChar, matching the other overloads.
                If strRFIDRightHook Is Nothing Then
                    scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
                End If
                If strRFIDLeftHook Is Nothing Then
                    scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
                End If
                ' Runs on the caller's connection, so it shares that connection's session with the
                ' identity read below.
                scCommand.ExecuteNonQuery()
            End Using

            ' Correct only because both commands share scConnection: @@Identity reports the last
            ' identity value created in that connection's session.
            Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                ' CLng turns the scalar into the returned key; a DBNull result throws and is
                ' wrapped by the general Catch.
                lngID = CLng(scCommand.ExecuteScalar)
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' Kept ahead of the general clause so that thread aborts pass through unwrapped.
            Throw
        Catch ex As Exception
            ' The caller's connection is left exactly as it was, open, after a failure, because
            ' nothing in this method closes it.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try

        ' The identity value read on the caller's connection.
        Return lngID
    End Function


    ''' <summary>
    ''' Explicit-key insert on a connection the caller owns. The caller must open the connection
    ''' beforehand and close it afterwards. fldKnockingBoxID comes from lngfldKnockingBoxID, and
    ''' nothing is read back.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
       ByVal lngfldKnockingBoxID As Long, _
       ByVal strfldKnockingBoxRFID As String, _
       ByVal strfldKnockingBoxSex As String, _
       ByVal shtfldKnockingBoxDentition As Nullable(Of Short), _
       ByVal strfldKnockingBoxEarTag As String, _
       ByVal strfldKnockingBoxNotes As String, _
       ByVal blnfldKnockingBoxProcessed As Boolean, _
       ByVal strfldNLISException As String, _
       ByVal strfldNLISTestingAction As String, _
       ByVal strfldNLISTestingInstructions As String, _
       ByVal dtfldKnockingBoxDateTime As Nullable(Of Date), _
       ByVal decfldKnockingBoxLiveWgt As Nullable(Of Decimal), ByVal strRFIDRightHook As String, ByVal strRFIDLeftHook As String _
   )

        Try

            ' There are 14 columns with fldKnockingBoxID first, matching the own-connection
            ' explicit-key overload, so both lists must change together.
            Dim strsql As String = "INSERT INTO [KNOCKINGBOX] (" & _
                "[fldKnockingBoxID], " & _
                "[fldKnockingBoxRFID], " & _
                "[fldKnockingBoxSex], " & _
                "[fldKnockingBoxDentition], " & _
                "[fldKnockingBoxEarTag], " & _
                "[fldKnockingBoxNotes], " & _
                "[fldKnockingBoxProcessed], " & _
                "[fldNLISException], " & _
                "[fldNLISTestingAction], " & _
                "[fldNLISTestingInstructions], " & _
                "[fldKnockingBoxDateTime], " & _
                "[fldKnockingBoxLiveWgt], [RFIDRightHook], [RFIDLeftHook]) VALUES (" & _
                "@fldKnockingBoxID, " & _
                "@fldKnockingBoxRFID, " & _
                "@fldKnockingBoxSex, " & _
                "@fldKnockingBoxDentition, " & _
                "@fldKnockingBoxEarTag, " & _
                "@fldKnockingBoxNotes, " & _
                "@fldKnockingBoxProcessed, " & _
                "@fldNLISException, " & _
                "@fldNLISTestingAction, " & _
                "@fldNLISTestingInstructions, " & _
                "@fldKnockingBoxDateTime, " & _
                "@fldKnockingBoxLiveWgt, @RFIDRightHook, @RFIDLeftHook)"

            ' The command is disposed at End Using, but the caller's connection is not. The same
            ' no-pending-transaction precondition holds as in the other caller-connection
            ' overload.
            Using scCommand As New SqlCommand(strsql, scConnection)
                ' Sent as BigInt, the same as the explicit key in the own-connection overload.
                scCommand.Parameters.Add("@fldKnockingBoxID", SqlDbType.BigInt).Value = lngfldKnockingBoxID
                ' RFID again skips the Nothing check, so a non-Nothing string is required.
                scCommand.Parameters.Add("@fldKnockingBoxRFID", SqlDbType.VarChar).Value = strfldKnockingBoxRFID
                ' Nothing becomes NULL; an empty string stays an empty string.
                If strfldKnockingBoxSex Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxSex", SqlDbType.VarChar).Value = strfldKnockingBoxSex
                End If

                ' An empty Nullable is sent as NULL, and a present Short is sent as a SmallInt of
                ' the same value.
                If shtfldKnockingBoxDentition Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxDentition", SqlDbType.SmallInt).Value = shtfldKnockingBoxDentition
                End If

                If strfldKnockingBoxEarTag Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxEarTag", SqlDbType.VarChar).Value = strfldKnockingBoxEarTag
                End If

                If strfldKnockingBoxNotes Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxNotes", SqlDbType.VarChar).Value = strfldKnockingBoxNotes
                End If

                ' True maps to 1 and False to 0.
                scCommand.Parameters.Add("@fldKnockingBoxProcessed", SqlDbType.Bit).Value = blnfldKnockingBoxProcessed

                If strfldNLISException Is Nothing Then
                    scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldNLISException", SqlDbType.VarChar).Value = strfldNLISException
                End If

                If strfldNLISTestingAction Is Nothing Then
                    scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldNLISTestingAction", SqlDbType.VarChar).Value = strfldNLISTestingAction
                End If

                If strfldNLISTestingInstructions Is Nothing Then
                    scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldNLISTestingInstructions", SqlDbType.VarChar).Value = strfldNLISTestingInstructions
                End If

                ' Date values outside the SQL datetime range fail at execution and are then
                ' wrapped.
                If dtfldKnockingBoxDateTime Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxDateTime", SqlDbType.DateTime).Value = dtfldKnockingBoxDateTime
                End If

                ' The decimal shape is inferred from the value sent.
                If decfldKnockingBoxLiveWgt Is Nothing Then
                    scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@fldKnockingBoxLiveWgt", SqlDbType.Decimal).Value = decfldKnockingBoxLiveWgt
                End If
                ' The hook RFIDs are Unicode parameters here, as in the other overloads.
                If strRFIDRightHook Is Nothing Then
                    scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@RFIDRightHook", SqlDbType.NVarChar).Value = strRFIDRightHook
                End If
                If strRFIDLeftHook Is Nothing Then
                    scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = System.DBNull.Value
                Else
                    scCommand.Parameters.Add("@RFIDLeftHook", SqlDbType.NVarChar).Value = strRFIDLeftHook
                End If
                ' This is the last step; the method returns without reading an identity and
                ' without touching the connection's open state.
                scCommand.ExecuteNonQuery()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            ' Rethrown unchanged so that thread aborts are not hidden inside an
            ' ApplicationException.
            Throw
        Catch ex As Exception
            ' The failure is wrapped with the same message as the other overloads, and the
            ' original exception is kept as InnerException.
            Throw New ApplicationException("clsDbKNOCKINGBOX.Insert: Error inserting record to table ""KNOCKINGBOX"": " & ex.Message, ex)
        End Try
    End Sub

#End Region

End Class
