' Part of the stand-in for SQL Server: one client connection speaking TDS 7.4 (MS-TDS) the way
' System.Data.SqlClient uses it: PRELOGIN (no encryption), LOGIN7, SQL batches, RPC calls of
' sp_executesql and transaction-manager requests. The statements run in a
' DatabaseSession (SQLite); results go back as COLMETADATA, ROW, DONE and ERROR tokens.

Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Serves one client connection. Run reads each whole message through ReadMessage and hands it, by
''' packet type, to a handler that builds the reply in a TokenWriter. Send then splits that reply
''' into 4096-byte packets. The DatabaseSession opened at login serves every later request and is
''' closed when the loop ends.
''' </summary>
Friend Class TdsSession

    Private Const PacketDataSize As Integer = 4088  ' 4096-byte packets, less the 8-byte header

    Private ReadOnly m_tcClient As TcpClient
    Private ReadOnly m_nsStream As NetworkStream
    Private ReadOnly m_strDataFolder As String
    Private ReadOnly m_intSpid As Integer
    Private m_dbSession As DatabaseSession
    Private m_lngTransactionId As Long

    Private Shared ReadOnly s_encAnsi As Encoding = Encoding.GetEncoding(1252)

    Public Sub New(ByVal tcClient As TcpClient, ByVal strDataFolder As String, ByVal intSpid As Integer)
        m_tcClient = tcClient
        m_nsStream = tcClient.GetStream()
        m_strDataFolder = strDataFolder
        m_intSpid = intSpid
    End Sub

    Public Sub Run()
        Try
            Do
                Dim bytType As Byte, bytStatus As Byte
                Dim abPayload As Byte() = ReadMessage(bytType, bytStatus)
                If abPayload Is Nothing Then Exit Do
                Select Case bytType
                    Case 18 : HandlePrelogin()
                    Case 16 : If Not HandleLogin(abPayload) Then Exit Do
                    Case 1 : HandleBatch(abPayload, bytStatus)
                    Case 3 : HandleRpc(abPayload, bytStatus)
                    Case 14 : HandleTransaction(abPayload, bytStatus)
                    ' Any other message type ends the session. That includes the attention (type
                    ' 6) SqlClient sends to cancel a command, which SQL Server acknowledges with a
                    ' DONE token.
                    Case Else
                        Exit Do
                End Select
            Loop
        Catch ex As IOException
            ' The client closed the connection.
        Catch ex As Exception
            Console.Error.WriteLine("Session " & m_intSpid & ": " & ex.ToString())
        Finally
            If m_dbSession IsNot Nothing Then m_dbSession.Close()
            m_tcClient.Close()
        End Try
    End Sub

    ' ---- Packets ----

    ' Reads packets up to the one marked end-of-message; Nothing when the client has gone.
    Private Function ReadMessage(ByRef bytType As Byte, ByRef bytStatus As Byte) As Byte()
        Dim msPayload As New MemoryStream()
        Dim blnFirst As Boolean = True
        Do
            Dim abHeader As Byte() = ReadExactly(8)
            If abHeader Is Nothing Then Return Nothing
            If blnFirst Then
                bytType = abHeader(0)
                bytStatus = abHeader(1)
                blnFirst = False
            End If
            Dim intLength As Integer = (CInt(abHeader(2)) << 8) Or abHeader(3)
            Dim abData As Byte() = ReadExactly(intLength - 8)
            If abData Is Nothing Then Return Nothing
            msPayload.Write(abData, 0, abData.Length)
            If (abHeader(1) And 1) <> 0 Then Exit Do
        Loop
        Return msPayload.ToArray()
    End Function

    Private Function ReadExactly(ByVal intCount As Integer) As Byte()
        Dim abBuffer(intCount - 1) As Byte
        Dim intRead As Integer = 0
        While intRead < intCount
            Dim intGot As Integer = m_nsStream.Read(abBuffer, intRead, intCount - intRead)
            If intGot <= 0 Then Return Nothing
            intRead += intGot
        End While
        Return abBuffer
    End Function

    ' Sends a tabular-result message (type 4), split into packets.
    Private Sub Send(ByVal twTokens As TokenWriter)
        Dim abData As Byte() = twTokens.ToArray()
        Dim intOffset As Integer = 0
        Dim intPacketId As Integer = 1
        Do
            Dim intChunk As Integer = Math.Min(PacketDataSize, abData.Length - intOffset)
            Dim blnLast As Boolean = (intOffset + intChunk >= abData.Length)
            Dim abPacket(intChunk + 7) As Byte
            abPacket(0) = 4
            abPacket(1) = CByte(If(blnLast, 1, 0))
            abPacket(2) = CByte((intChunk + 8) >> 8)
            abPacket(3) = CByte((intChunk + 8) And &HFF)
            abPacket(4) = CByte((m_intSpid >> 8) And &HFF)
            abPacket(5) = CByte(m_intSpid And &HFF)
            abPacket(6) = CByte(intPacketId And &HFF)
            Array.Copy(abData, intOffset, abPacket, 8, intChunk)
            m_nsStream.Write(abPacket, 0, abPacket.Length)
            intOffset += intChunk
            intPacketId += 1
            If blnLast Then Exit Do
        Loop
    End Sub

    ' ---- Requests ----

    Private Sub HandlePrelogin()
        ' Options VERSION, ENCRYPTION, INSTOPT, MARS; big-endian offsets from the payload start.
        Dim abOptions As Byte()() = {
            New Byte() {11, 0, 0, 0, 0, 0},
            New Byte() {2},
            New Byte() {0},
            New Byte() {0}}
        Dim abTokens As Byte() = {0, 1, 2, 4}
        Dim tw As New TokenWriter()
        Dim intOffset As Integer = abOptions.Length * 5 + 1
        For i As Integer = 0 To abOptions.Length - 1
            tw.B(abTokens(i))
            tw.B(CByte(intOffset >> 8)) : tw.B(CByte(intOffset And &HFF))
            tw.B(0) : tw.B(CByte(abOptions(i).Length))
            intOffset += abOptions(i).Length
        Next
        tw.B(&HFF)
        For Each abOption As Byte() In abOptions
            tw.Bytes(abOption)
        Next
        Send(tw)
    End Sub

    Private Function HandleLogin(ByVal abPayload As Byte()) As Boolean
        ' Only the packet size and database name are read from LOGIN7. User name and password are
        ' never checked, unlike SQL Server.
        Dim intPacketSize As Integer = BitConverter.ToInt32(abPayload, 8)
        Dim intDbOffset As Integer = BitConverter.ToUInt16(abPayload, 68)
        Dim intDbLength As Integer = BitConverter.ToUInt16(abPayload, 70)
        Dim strDatabase As String = Encoding.Unicode.GetString(abPayload, intDbOffset, intDbLength * 2)

        Dim tw As New TokenWriter()
        Try
            m_dbSession = New DatabaseSession(m_strDataFolder, strDatabase)
        Catch ex As StandInSqlException
            tw.ErrorToken(ex.Number, 11, ex.Message)
            tw.Done(&HFD, &H2, 0, 0)
            Send(tw)
            Return False
        End Try
        tw.EnvChangeString(1, m_dbSession.DatabaseName, "master")
        tw.EnvChangeBytes(7, TokenWriter.Collation, New Byte() {})
        tw.LoginAck()
        ' The requested packet size is echoed as accepted, yet Send always uses 4096-byte packets,
        ' whereas SQL Server sends at the negotiated size.
        tw.EnvChangeString(4, intPacketSize.ToString(), intPacketSize.ToString())
        tw.Done(&HFD, 0, 0, 0)
        Send(tw)
        Return True
    End Function

    Private Sub HandleBatch(ByVal abPayload As Byte(), ByVal bytStatus As Byte)
        Dim tw As New TokenWriter()
        ResetIfAsked(bytStatus, tw)
        Dim intStart As Integer = BitConverter.ToInt32(abPayload, 0) ' ALL_HEADERS
        Dim strSql As String = Encoding.Unicode.GetString(abPayload, intStart, abPayload.Length - intStart)
        RunStatements(tw, strSql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase), False)
        Send(tw)
    End Sub

    ' RPC: sp_executesql (procedure id 10), the only one SqlClient calls here: statement,
    ' declarations, parameters.
    Private Sub HandleRpc(ByVal abPayload As Byte(), ByVal bytStatus As Byte)
        Dim tw As New TokenWriter()
        ResetIfAsked(bytStatus, tw)
        Dim prReader As New PayloadReader(abPayload, BitConverter.ToInt32(abPayload, 0))
        ' The procedure id is skipped unchecked, so every RPC runs as sp_executesql, whereas SQL
        ' Server runs the procedure the request names.
        prReader.Bytes(6) ' &HFFFF, the procedure id, option flags

        Dim lstValues As New List(Of Object)
        Dim dctParams As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim strMissing As String = Nothing
        While prReader.Position < abPayload.Length
            Dim strName As String = prReader.Unicode(prReader.B())
            Dim bytFlags As Byte = prReader.B()
            Dim objValue As Object = ReadParameterValue(prReader)
            If lstValues.Count < 2 AndAlso strName.Length = 0 Then
                lstValues.Add(objValue)
            Else
                ' fDefaultValue: the client had no value for this parameter.
                If (bytFlags And 2) <> 0 AndAlso strMissing Is Nothing Then strMissing = strName
                dctParams(strName) = objValue
            End If
        End While

        If strMissing IsNot Nothing Then
            WriteError(tw, 8178, "The parameterized query '(" & If(lstValues.Count > 1, CStr(lstValues(1)), "") & ")" & _
                CStr(lstValues(0)) & "' expects the parameter '" & strMissing & "', which was not supplied.", True)
        Else
            RunStatements(tw, CStr(lstValues(0)), dctParams, True)
        End If
        Send(tw)
    End Sub

    Private Sub HandleTransaction(ByVal abPayload As Byte(), ByVal bytStatus As Byte)
        Dim tw As New TokenWriter()
        ResetIfAsked(bytStatus, tw)
        ' Only the request type is read. The isolation level that SQL Server applies on begin is
        ' ignored, and other request types get only a DONE.
        Select Case BitConverter.ToUInt16(abPayload, BitConverter.ToInt32(abPayload, 0))
            Case 5 ' TM_BEGIN_XACT
                m_dbSession.Run("BEGIN")
                m_lngTransactionId += 1
                tw.EnvChangeBytes(8, BitConverter.GetBytes(m_lngTransactionId), New Byte() {})
            Case 7 ' TM_COMMIT_XACT
                m_dbSession.Run("COMMIT")
                tw.EnvChangeBytes(9, New Byte() {}, BitConverter.GetBytes(m_lngTransactionId))
            Case 8 ' TM_ROLLBACK_XACT
                m_dbSession.Run("ROLLBACK")
                tw.EnvChangeBytes(10, New Byte() {}, BitConverter.GetBytes(m_lngTransactionId))
        End Select
        tw.Done(&HFD, 0, 0, 0)
        Send(tw)
    End Sub

    ' RESETCONNECTION (0x08): a pooled connection is reused; acknowledged.
    Private Sub ResetIfAsked(ByVal bytStatus As Byte, ByVal tw As TokenWriter)
        ' Only the acknowledgement is written; session state is not reset as SQL Server does.
        If (bytStatus And &H8) <> 0 Then tw.EnvChangeBytes(18, New Byte() {}, New Byte() {})
    End Sub

    ' ---- Results ----

    Private Sub RunStatements(ByVal tw As TokenWriter, ByVal strSql As String, ByVal dctParams As Dictionary(Of String, Object), ByVal blnRpc As Boolean)
        Dim exError As StandInSqlException = Nothing
        Dim lstResults As List(Of StatementResult) = m_dbSession.Execute(strSql, dctParams, exError)

        Dim bytDone As Byte = CByte(If(blnRpc, &HFF, &HFD))
        For i As Integer = 0 To lstResults.Count - 1
            Dim srResult As StatementResult = lstResults(i)
            If srResult.Columns IsNot Nothing Then
                tw.ColMetadata(srResult.Columns)
                For Each aoRow As Object() In srResult.Rows
                    tw.Row(srResult.Columns, aoRow)
                Next
            End If
            Dim intStatus As Integer = If(srResult.HasCount, &H10, 0)
            If blnRpc OrElse exError IsNot Nothing OrElse i < lstResults.Count - 1 Then intStatus = intStatus Or 1
            tw.Done(bytDone, intStatus, srResult.CurCmd, If(srResult.HasCount, srResult.Count, 0))
        Next

        If exError IsNot Nothing Then
            WriteError(tw, exError.Number, exError.Message, blnRpc)
        ElseIf blnRpc Then
            tw.ReturnStatus(0)
            tw.Done(&HFE, 0, 224, 0)
        ElseIf lstResults.Count = 0 Then
            tw.Done(&HFD, 0, 0, 0)
        End If
    End Sub

    ' ERROR token and the final DONE (or, after an RPC, RETURNSTATUS and DONEPROC) marked as error.
    Private Sub WriteError(ByVal tw As TokenWriter, ByVal intNumber As Integer, ByVal strMessage As String, ByVal blnRpc As Boolean)
        tw.ErrorToken(intNumber, 16, strMessage)
        If blnRpc Then
            tw.ReturnStatus(-6)
            tw.Done(&HFE, &H2, 224, 0)
        Else
            tw.Done(&HFD, &H2, 0, 0)
        End If
    End Sub

    ' ---- Request parsing ----

    ' One parameter value: TYPE_INFO, then the value; DBNull.Value for NULL.
    Private Shared Function ReadParameterValue(ByVal pr As PayloadReader) As Object
        Dim bytType As Byte = pr.B()
        Select Case bytType
            Case &H26, &H68, &H6D, &H6F, &H24 ' INTN, BITN, FLTN, DATETIMN, GUID
                pr.B()
                Dim intLength As Integer = pr.B()
                If intLength = 0 Then Return DBNull.Value
                Dim abValue As Byte() = pr.Bytes(intLength)
                Select Case bytType
                    Case &H26
                        Select Case intLength
                            Case 2 : Return BitConverter.ToInt16(abValue, 0)
                            Case 4 : Return BitConverter.ToInt32(abValue, 0)
                            Case Else : Return BitConverter.ToInt64(abValue, 0)
                        End Select
                    Case &H68 : Return abValue(0) <> 0
                    Case &H6D : Return BitConverter.ToDouble(abValue, 0)
                    Case &H6F
                        Dim lngTicks300 As Long = BitConverter.ToUInt32(abValue, 4)
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(abValue, 0)).AddTicks(lngTicks300 * 10000000L \ 300L)
                    Case Else
                        Return New Guid(abValue)
                End Select
            Case &H6C ' NUMERICN
                pr.B()
                pr.B()
                Dim bytScale As Byte = pr.B()
                Dim intLength As Integer = pr.B()
                If intLength = 0 Then Return DBNull.Value
                Dim blnPositive As Boolean = (pr.B() = 1)
                Dim abMagnitude(15) As Byte
                Array.Copy(pr.Bytes(intLength - 1), abMagnitude, intLength - 1)
                Return New Decimal(BitConverter.ToInt32(abMagnitude, 0), BitConverter.ToInt32(abMagnitude, 4), _
                    BitConverter.ToInt32(abMagnitude, 8), Not blnPositive, bytScale)
            Case &HA7, &HE7 ' VARCHAR, NVARCHAR
                pr.Bytes(7) ' maximum length, collation
                Dim intLength As Integer = pr.U16()
                If intLength = &HFFFF Then Return DBNull.Value
                Dim abValue As Byte() = pr.Bytes(intLength)
                Return If(bytType = &HE7, Encoding.Unicode.GetString(abValue), s_encAnsi.GetString(abValue))
            Case Else
                ' Types SQL Server accepts, such as varbinary or datetime2, end here; Run catches
                ' the exception and closes the connection.
                Throw New NotSupportedException("Parameter type 0x" & bytType.ToString("X2") & " is not supported by this server.")
        End Select
    End Function

End Class

' Sequential reads from a request payload (little-endian).
Friend Class PayloadReader
    Private ReadOnly m_abData As Byte()
    Public Position As Integer

    Public Sub New(ByVal abData As Byte(), ByVal intStart As Integer)
        m_abData = abData
        Position = intStart
    End Sub

    Public Function B() As Byte
        Position += 1
        Return m_abData(Position - 1)
    End Function

    Public Function U16() As Integer
        Position += 2
        Return BitConverter.ToUInt16(m_abData, Position - 2)
    End Function

    Public Function Bytes(ByVal intCount As Integer) As Byte()
        Dim abResult(intCount - 1) As Byte
        Array.Copy(m_abData, Position, abResult, 0, intCount)
        Position += intCount
        Return abResult
    End Function

    Public Function Unicode(ByVal intChars As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(intChars * 2))
    End Function
End Class
