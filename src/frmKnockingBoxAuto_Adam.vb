Imports System.Data.SqlClient
Imports SerialNET
Imports System.Text

Public Class frmKnockingBoxAuto_Adam

    '========================================================
    Private m_blnExit As Boolean
    ''' <summary>
    ''' Set to True only by FormClosing and cleared by m_tmrStart_Tick. Every loop in MainCycle
    ''' checks it, so closing the form unwinds both the current cycle and the outer repeat loop.
    ''' </summary>
    Private m_blnExitMain As Boolean
    ''' <summary>
    ''' One-shot wait for a tag after the switch is detected. Load sets its interval to the TimeOut
    ''' setting times 1000, so a setting of 10 gives 10000 ms.
    ''' </summary>
    Private WithEvents m_tmrTimeout As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Fires once, 100 ms after Load, so the form can finish showing before the blocking cycle loop
    ''' starts inside its Tick handler.
    ''' </summary>
    Private WithEvents m_tmrStart As New System.Windows.Forms.Timer
    Private m_blnRFiDDataBuffer As Boolean
    Private m_strSex As String = ""
    ''' <summary>
    ''' True when no tag arrived before the timeout. MainCycle then makes a number from the
    ''' RFiDSerialNumber config value, and SaveKnockingBoxData skips the exception lookups for it.
    ''' </summary>
    Private m_blnNewSerial As Boolean
    ''' <summary>
    ''' Hand-off slot between the serial OnRead handler, which fills it, and MainCycle, which copies
    ''' and clears it.
    ''' </summary>
    Private m_strRFiDData As String = ""
    ''' <summary>
    ''' Replaced with a fresh instance whenever isDispose reports True, so callers must not keep
    ''' their own reference to it.
    ''' </summary>
    Dim clsAdam4050 As New ADAM4050.clsADAM4050
    Dim license As New SerialNET.License()
    '========================================================
    ' Contains a reference to the Serial Port for RFiD control
    Private WithEvents SerialRFIDTag As New SerialNET.Port()

    ''' <summary>
    ''' Runs one pass: it polls the switch input until it changes, closes the gate, waits for a tag
    ''' or the timeout, saves the record, reopens the gate and refreshes the history. Everything
    ''' runs on the UI thread, and the DoEvents calls are what let serial and timer events update
    ''' the shared fields between polls.
    ''' </summary>
    Private Sub MainCycle()

        Try
            lblPrompt.Text = "Waiting for switch..."
            m_blnExit = False

            '2. Wait for infrared
            '   - if not continue to wait for infrared
            '   - if yes, continue
            txtRFiD.Focus()

            ' The tag port is opened before the switch wait. A tag read during that wait stays in
            ' m_strRFiDData and is taken on the first pass of the second loop.
            OpenSerialPort()
            If clsAdam4050.isDispose() = True Then
                clsAdam4050 = New ADAM4050.clsADAM4050
                Logging("clsAdam4050.isDispose - Object was disposed.")
            End If
            clsAdam4050.InitialiseAdam4050()
            ' g_strPollingTime is used as a sleep in milliseconds here and after each input-module
            ' reopen.
            Threading.Thread.Sleep(g_strPollingTime)
            Application.DoEvents()
            Do
                Try


                    ' Recreating the object also requires InitialiseAdam4050 before ReadIO can be
                    ' called on it.
                    If clsAdam4050.isDispose() = True Then
                        clsAdam4050 = New ADAM4050.clsADAM4050
                        clsAdam4050.InitialiseAdam4050()
                        Logging("clsAdam4050.isDispose - Object was disposed.")
                    End If

                    ' A True reading keeps the loop waiting, and a False reading ends it. Each
                    ' True read closes and reinitialises the module port before the next poll.
                    If clsAdam4050.ReadIO(g_strSwitchPort) = True Then
                        m_blnExit = False
                        clsAdam4050.ClosePort()
                        Threading.Thread.Sleep(g_strPollingTime)
                        Application.DoEvents()
                        clsAdam4050.InitialiseAdam4050()
                        Threading.Thread.Sleep(g_strPollingTime)
                        Application.DoEvents()
                    Else
                        m_blnExit = True
                    End If

                Catch ex As Exception
                    ' A failed read gets the same close and reinitialise sequence, and polling
                    ' continues because m_blnExit is forced back to False.
                    clsAdam4050.ClosePort()
                    Threading.Thread.Sleep(g_strPollingTime)
                    Application.DoEvents()
                    clsAdam4050.InitialiseAdam4050()
                    Threading.Thread.Sleep(g_strPollingTime)
                    Application.DoEvents()
                    Logging("clsAdam4050.ReadIO - " & ex.Message)

                    m_blnExit = False
                End Try

                ' Checked after every poll so a form close ends the wait even while the switch is
                ' held.
                If m_blnExitMain Then
                    m_blnExit = True
                End If


            Loop Until m_blnExit

            If m_blnExitMain Then
                Exit Sub
            End If

            'CONTINUE
            lblPrompt.Text = "Switch detected..."

            ' The gate is closed while the module port is still open from the polling loop. The
            ' port is then closed because the tag wait does not use the module.
            ControlGate(False)
            clsAdam4050.ClosePort()

            '3. Wait for the timeout
            '   - if not continue waiting
            '   - if yes, continue
            m_tmrTimeout.Enabled = True
            ' Reset after enabling the timer. From here, only the timeout tick, arriving tag data
            ' or a form close can end the next loop.
            m_blnExit = False


            '4. Read RFiD Data
            '   - if not continue reading until the timeout
            '   - if yes, continue

            Dim strMyRFiDData As String

            Do
                strMyRFiDData = ""

                ' Copying and then clearing the slot means each tag read is consumed by one cycle
                ' only.
                If m_strRFiDData <> "" Then
                    strMyRFiDData = m_strRFiDData
                    m_strRFiDData = ""
                End If

                If strMyRFiDData <> "" Then
                    ' Stopping the timer stops a later tick from marking this cycle, or the next
                    ' one, as a timeout.
                    m_tmrTimeout.Enabled = False
                    m_blnNewSerial = False
                    m_blnExit = True
                Else
                    ' When no data is waiting, the loop sleeps and then pumps events, giving the
                    ' OnRead handler and the timer a chance to run.
                    Threading.Thread.Sleep(g_strPollingTime)
                    Application.DoEvents()
                End If

                If m_blnExitMain Then
                    m_blnExit = True
                End If

            Loop Until m_blnExit
            CloseSerialPort()

            If m_blnNewSerial Then
                ' On timeout, the stored counter plus one becomes the saved RFID value. For
                ' example, 1041 becomes "1042", which is written back so the next timeout
                ' continues from there.
                strMyRFiDData = CDbl(clsDbCONFIG.GetValue("RFiDSerialNumber")) + 1
                clsDbCONFIG.Update("RFiDSerialNumber", strMyRFiDData)
            End If

            If m_blnExitMain Then
                Exit Sub
            End If

            'Add logging
            Logging("1. RFiD - " & strMyRFiDData)
            ' SaveKnockingBoxData reads m_blnNewSerial, so the flag must still hold this cycle's
            ' value at this point.
            SaveKnockingBoxData(strMyRFiDData)

            Logging("SaveKnockingBoxData - " & strMyRFiDData)
            strMyRFiDData = ""

            ' The module is opened again only to drive the gate output, then closed so the next
            ' MainCycle can reinitialise it.
            clsAdam4050.InitialiseAdam4050()
            Threading.Thread.Sleep(g_strPollingTime)
            Application.DoEvents()
            ControlGate(True)
            clsAdam4050.ClosePort()
            Threading.Thread.Sleep(g_strPollingTime)
            Application.DoEvents()

            '2. Populate_DG
            Populate_dg()


        Catch ex As Exception
            Logging("MainCycle - " & ex.Message)
            ' Any failure that escapes the cycle restarts the whole application rather than
            ' retrying in place.
            Application.Restart()
        End Try
    End Sub

    ''' <summary>
    ''' Removes "&amp;nbsp;" and spaces. It then turns every character below ChrW(31) or from
    ''' ChrW(127) upward into a space and removes those spaces too. For example, "AB" &amp; vbTab
    ''' &amp; "C" becomes "AB C" and then "ABC".
    ''' </summary>
    Public Shared Function CleanString(ByVal strEdit As String) As String
        Dim sb As New StringBuilder(strEdit)
        sb.Replace("&nbsp;", "") '* remove HTML spaces
        sb.Replace(" ", "")
        For i As Integer = 0 To sb.Length - 1
            Dim c As Char = sb(i)
            If c.CompareTo(ChrW(31)) < 0 OrElse _
               c.CompareTo(ChrW(127)) >= 0 Then
                ' Replacing one character with one character keeps the length fixed, so the loop
                ' bound stays valid while every occurrence of c is replaced at once.
                sb.Replace(c, " ")
            End If
        Next i
        sb.Replace(" ", "")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reads the earliest buffered scan from today's date range, strips it to word characters,
    ''' dots, @ and hyphens, and then calls the buffer Delete. It returns "" when no row exists or
    ''' any step fails.
    ''' </summary>
    Private Function GetDataFromBuffer() As String

        Dim strSelect As String
        Dim myRFiDBufferID As Guid = New Guid
        Dim strReceivedData As String = ""

        Try
            strSelect = "SELECT TOP (1) RFiDBufferID, ScannedData"
            ' The day range is built from today's date formatted yyyy-MM-dd, and SQL Server style
            ' 102 parses it back. This limits the query to 00:00:00 through 23:59:59 of the
            ' current day.
            strSelect += " FROM kbRFiDBuffer WHERE (ScannedDateTime BETWEEN CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd") & " 00:00:00', 102) AND CONVERT(DATETIME, '" & Format(Now(), "yyyy-MM-dd") & " 23:59:59', 102))"
            strSelect += " ORDER BY ScannedDateTime"

            Using Conn As New SqlConnection(mdlStart.g_strConnectionString)
                Dim Comm As New SqlCommand(strSelect, Conn)
                Conn.Open()
                Dim Reader As SqlDataReader = Comm.ExecuteReader
                ' With TOP (1), at most one row is read. A null RFiDBufferID leaves the returned
                ' data as "".
                While Reader.Read
                    If Not Reader("RFiDBufferID") Is DBNull.Value Then
                        myRFiDBufferID = Reader("RFiDBufferID")
                        strReceivedData = Reader("ScannedData")
                    End If
                End While
                Reader.Close()
                Conn.Close()
            End Using

            Threading.Thread.Sleep(500)
            Application.DoEvents()

            'FILTER OUT ALL NON ALPHA NUMERIC
            strReceivedData = System.Text.RegularExpressions.Regex.Replace(strReceivedData, "[^\w\.@-]", "").Trim

            'Delete from buffer
            clsDbkbRFiDBuffer.Delete()

        Catch ex As Exception
            Logging("GetDataFromBuffer - " & ex.Message)
        End Try

        Return strReceivedData

    End Function

    '1. Define serial port parameters
    'Detect incoming serial port communications from the rfid reader
    Private Sub OpenSerialPort()

        'Prepare serial port object
        Try

            ' The port name setting is reduced to its number, so "COM3" becomes "3".
            SerialRFIDTag.ComPort = Replace(g_strTagPortName, "COM", "")
            SerialRFIDTag.BaudRate = g_strTagBaud
            SerialRFIDTag.ByteSize = g_strTagDatabits
            ' Any parity text other than the four named values falls back to None.
            Select Case g_strTagParity
                Case "None"
                    SerialRFIDTag.Parity = SerialNET.Parity.None
                Case "Odd"
                    SerialRFIDTag.Parity = SerialNET.Parity.Odd
                Case "Even"
                    SerialRFIDTag.Parity = SerialNET.Parity.Even
                Case "Mark"
                    SerialRFIDTag.Parity = SerialNET.Parity.Mark
                Case "Space"
                    SerialRFIDTag.Parity = SerialNET.Parity.Space
                Case Else
                    SerialRFIDTag.Parity = SerialNET.Parity.None
            End Select
            ' The stop-bit setting is converted to an integer and compared with "1" and "2". Any
            ' other value, such as 0 or 3, selects One.
            Select Case CInt(g_strTagStopBits)
                Case "1"
                    SerialRFIDTag.StopBits = SerialNET.StopBits.One
                Case "2"
                    SerialRFIDTag.StopBits = SerialNET.StopBits.Two
                Case Else
                    SerialRFIDTag.StopBits = SerialNET.StopBits.One
            End Select

            SerialRFIDTag.StartTrigger = clsAppConfigSettings.ReadSetting("StartTrigger")
            ' The EndTrigger setting is stored as a character code and converted to the matching
            ' character, so "3" gives ChrW(3).
            SerialRFIDTag.EndTrigger = ChrW(CInt(clsAppConfigSettings.ReadSetting("EndTrigger"))) '03 <ETX>

            'Open serial port
            SerialRFIDTag.Enabled = True

        Catch ex As Exception
            Logging("OpenSerialPort - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs whenever the port delivers a frame. It removes everything except word characters, dots,
    ''' @ and hyphens, so framing and line-end characters disappear. For example, ChrW(2) &amp; "982
    ''' 000123" &amp; vbCr becomes "982000123".
    ''' </summary>
    Private Sub SerialRFIDTag_OnRead(ByVal strData As String) Handles SerialRFIDTag.OnRead


        Dim strReceivedData As String = System.Text.RegularExpressions.Regex.Replace(strData, "[^\w\.@-]", "").Trim
        Try

            If strReceivedData Is Nothing Then

                Logging("ERROR RFID TAG HAS NO DATA")
            Else
                ' Reads shorter than g_strRFIDLength are rejected and logged. For example, with a
                ' setting of 15, a 12-character result is dropped and never reaches the buffer.
                If strReceivedData.Length < CInt(g_strRFIDLength) Then
                    Logging("ERROR RFID TAG WAS NOT READ CORRECTLY PLEASE RESCAN")

                Else
                    ' Only tags not already known to clsDbKNOCKINGBOX are handed to MainCycle. A
                    ' repeat scan is still written to the buffer below.
                    Dim blnExists As Boolean = clsDbKNOCKINGBOX.CheckRFiD(strReceivedData)

                    If Not blnExists Then
                        'Continue processing
                        m_strRFiDData = strReceivedData
                    End If

                    ' Every read of acceptable length is buffered, whether or not it was new.
                    clsDbkbRFiDBuffer.Insert(Now, strReceivedData, True)

                End If
            End If

        Catch ex As Exception
            Logging("SerialRFIDTag_OnRead - " & ex.Message)
        End Try
    End Sub

    Private Sub CloseSerialPort()
        'Close serial port
        Try
            ' Disabling the port is how it is closed, mirroring OpenSerialPort, which opens it by
            ' setting Enabled to True.
            SerialRFIDTag.Enabled = False
        Catch ex As Exception
            Logging("CloseSerialPort - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the warning output and then shows a prompt. Because ShowPrompt blocks, the caller
    ''' does not continue until the display time has passed.
    ''' </summary>
    Private Sub ControlWarning(ByVal blnIsOn As Boolean)
        Dim strPromptData As String
        Dim intWarningPort As Integer = g_strWarningPort
        If blnIsOn Then
            'DO NOT PUT LOGGING HERE
            clsAdam4050.SendIO(intWarningPort, True)
            strPromptData = "Warning On"
        Else
            'DO NOT PUT LOGGING HERE
            clsAdam4050.SendIO(intWarningPort, False)
            strPromptData = "Warning Off"
        End If
        ShowPrompt(strPromptData)
    End Sub

    'Show prompt
    Private Sub ShowPrompt(ByVal strMessage As String)
        ' The UI thread blocks for g_strDisplayTime ms. DoEvents runs before the sleep so the
        ' label paints, and again afterwards so the cleared label repaints.
        lblPrompt.Text = strMessage
        Application.DoEvents()
        Threading.Thread.Sleep(g_strDisplayTime)
        Application.DoEvents()
        lblPrompt.Text = ""
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Drives the gate output through clsAdam4050. The module port must already be initialised.
    ''' MainCycle ensures this, but the button handlers call it at any point in the cycle, and any
    ''' failure is only logged.
    ''' </summary>
    Private Sub ControlGate(ByVal blnIsOpen As Boolean)
        Dim intGatePort As Integer = g_strGatePort

        Try
            If blnIsOpen Then

                clsAdam4050.SendIO(intGatePort, True)
                lblPrompt.Text = "Gate Open..."
            Else
                clsAdam4050.SendIO(intGatePort, False)
                lblPrompt.Text = "Gate Closed...Waiting for RFiD..."

            End If
        Catch ex As Exception
            Logging("ControlGate - " & ex.Message)

        End Try
    End Sub


#Region "Events"

    Private Sub frmKnockingBoxAuto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            license.LicenseKey = "YOUR_SERIALNET_LICENSE_KEY"
            Me.Text = "Knocking Box     " & String.Format("Version - {0}", My.Application.Info.Version.ToString)

            lblRFiDPort.Text = "RFiD Reader : " & mdlStart.g_strTagPortName
            lblSensorPort.Text = "Adam Unit : " & mdlStart.g_strAdamPortName

            lblSerialTimer.Text = "Serial Timer : " & mdlStart.g_strTimeOut & " secs"
            lblPollingTimer.Text = "Polling Timer : " & mdlStart.g_strPollingTime & " msecs"

            lblIPAddress.Text = "IP Address : " & clsNetwork.GetMachineIPAddress
            lblComputerName.Text = "Computer Name : " & Environment.MachineName
            ' Old knocking box rows are removed before the first history load, using a cutoff one
            ' day before now.
            clsDbKNOCKINGBOX.Delete(Now().AddDays(-1))
            Populate_dg()

            'Delay timer setting
            m_tmrTimeout.Interval = (CInt(g_strTimeOut) * 1000)
            ' Kept off until MainCycle detects the switch.
            m_tmrTimeout.Enabled = False

            'Start scan
            m_tmrStart.Interval = 100
            m_tmrStart.Enabled = True
        Catch ex As Exception
            Logging("frmKnockingBoxAuto_Load - " & ex.Message)
        End Try

    End Sub

    Private Sub frmKnockingBoxAuto_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Both timers are stopped before the exit flag is set, so neither can start another cycle
        ' or mark a timeout while shutting down.
        m_tmrTimeout.Enabled = False
        m_tmrTimeout.Dispose()

        m_tmrStart.Enabled = False
        m_tmrStart.Dispose()

        ' The running MainCycle loops see this at their next DoEvents pass and return, which also
        ' ends the outer loop in m_tmrStart_Tick.
        m_blnExitMain = True

        Try

            If SerialRFIDTag.Enabled = True Then
                SerialRFIDTag.Enabled = False
            End If
            SerialRFIDTag.Dispose()

        Catch ex As Exception
            ' If releasing the port fails, the process is ended at once instead of continuing the
            ' close.
            System.Diagnostics.Process.GetCurrentProcess.Kill()
        End Try

    End Sub

    'Save into database
    Private Sub SaveKnockingBoxData(ByVal strReceivedData As String)
        Dim strSelect As String
        Dim strStatusCode As String = ""
        Dim strProgramCode As String = ""
        Dim strNLISException As String = ""
        Dim strNLISInstructions As String = ""

        Try
            ' An empty value saves nothing, and the UI reset below is skipped too.
            If String.IsNullOrEmpty(strReceivedData) Then
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Generated numbers from a timeout skip both lookups, so they are always saved without
            ' an action.
            If Not m_blnNewSerial Then
                'Get Status Code and Program codes for RFiD
                strSelect = "SELECT fldNLISExceptionStatusCode, fldNLISExceptionProgramCode FROM NLISExceptions WHERE (fldNLISExceptionRFID = @fldNLISExceptionRFID)"
                Using Conn As New SqlConnection(mdlStart.g_strConnectionString)
                    Dim Comm As New SqlCommand(strSelect, Conn)
                    Conn.Open()
                    With Comm
                        .Parameters.AddWithValue("@fldNLISExceptionRFID", strReceivedData)
                    End With
                    Dim Reader As SqlDataReader = Comm.ExecuteReader
                    ' If several rows match, the last one read wins. If none match, both codes
                    ' stay "", and the second query is then run with empty parameters.
                    While Reader.Read
                        strStatusCode = Reader("fldNLISExceptionStatusCode")
                        strProgramCode = Reader("fldNLISExceptionProgramCode")
                    End While
                    Reader.Close()
                    Conn.Close()
                End Using

                'Based on Status Code ; Get the Action and instructions
                strSelect = "SELECT fldNLISTestingAction, fldNLISTestingInstructions FROM NLISTesting WHERE (fldNLISTestingstatusCode = @fldNLISTestingstatusCode) AND (fldNLISTestingProgram = @fldNLISTestingProgram)"
                Using Conn As New SqlConnection(mdlStart.g_strConnectionString)
                    Dim Comm As New SqlCommand(strSelect, Conn)
                    Conn.Open()
                    With Comm
                        .Parameters.AddWithValue("@fldNLISTestingstatusCode", strStatusCode)
                        .Parameters.AddWithValue("@fldNLISTestingProgram", strProgramCode)
                    End With
                    Dim Reader As SqlDataReader = Comm.ExecuteReader
                    ' Leaves strNLISException as "" when no testing row matches, which sends the
                    ' record down the plain insert path.
                    While Reader.Read
                        strNLISException = Reader("fldNLISTestingAction")
                        strNLISInstructions = Reader("fldNLISTestingInstructions")
                    End While
                    Reader.Close()
                    Conn.Close()
                End Using
            End If

            Dim strKnockingBoxRFID As String
            Dim strKnockingBoxName As String
            Dim strKnockingBoxHeifer As String
            Dim strTag As String
            Dim strUnTag As String

            strKnockingBoxRFID = strReceivedData.Replace(" ", "")
            strKnockingBoxName = ""
            ' Assigning 0 to a String variable stores the text "0".
            strKnockingBoxHeifer = 0
            strTag = ""
            strUnTag = ""

            ' A non-empty action turns the warning output on and shows a modal dialog that blocks
            ' the cycle until it is closed. The warning is then switched off, and the record is
            ' saved with the flag set and the action text.
            If strNLISException <> "" Then
                ControlWarning(True)

                Dim frmNLISExceptionDialog As New frmNLISException(strNLISException, strNLISInstructions)
                frmNLISExceptionDialog.ShowDialog()
                ControlWarning(False)


                'Insert Into database.. save knocking box data
                clsDbKNOCKINGBOX.Insert(strKnockingBoxRFID, strKnockingBoxName, strKnockingBoxHeifer, strTag, strUnTag, False, True, strNLISException, strNLISInstructions, Now(), Nothing, Nothing, Nothing)
            Else
                'Insert Into database.. save knocking box data
                clsDbKNOCKINGBOX.Insert(strKnockingBoxRFID, strKnockingBoxName, strKnockingBoxHeifer, strTag, strUnTag, False, False, "", "", Now(), Nothing, Nothing, Nothing)
            End If

            'Reset All after save.. or if no instruction
            txtRFiD.Text = ""
            txtRFiD.BackColor = Color.White
            lblPrompt.Text = ""
            m_strSex = ""
            ' This prompt also blocks for the display time before the gate is reopened in
            ' MainCycle.
            ShowPrompt("Data Saved Into Buffer ...")
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            Logging("SaveKnockingBoxData - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot: it disables itself, marks the cycle as a timeout, and ends MainCycle's tag wait on
    ''' that loop's next check.
    ''' </summary>
    Private Sub m_tmrTimeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_tmrTimeout.Tick
        m_tmrTimeout.Enabled = False
        m_blnNewSerial = True
        m_blnExit = True

    End Sub

    Private Sub Populate_dg()
        Dim ds As DataSet = clsDbKNOCKINGBOX.GetDataSetDisplay
        dg.DataSource = ds
        dg.DataBind()
        ' The count comes from the first table of the returned DataSet.
        lblMsg.Text = "RFiD History : " & ds.Tables(0).Rows.Count
    End Sub

    Private Sub dg_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles dg.InitializeLayout
        dg.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Rounded1Etched

        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxRFID").Header.Caption = "RFiD tags"
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxRFID").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxRFID").Width = 400

        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingAction").PerformAutoResize()
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingAction").Header.Caption = "Action"
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingAction").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingInstructions").PerformAutoResize()
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingInstructions").Header.Caption = "Instruction"
        dg.DisplayLayout.Bands(0).Columns("fldNLISTestingInstructions").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").PerformAutoResize()
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").Header.Caption = "Time"
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        ' Only the time of day is shown for each record.
        dg.DisplayLayout.Bands(0).Columns("fldKnockingBoxDateTime").Format = "HH:mm:ss"
    End Sub

#End Region

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub DatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseToolStripMenuItem.Click
        ' The connection dialog is modal, and the application restarts after it closes.
        Dim frmDatabaseConnection As New frmDatabaseConnection(gStrSoftwareVersion)

        frmDatabaseConnection.ShowDialog()
        frmDatabaseConnection.Dispose()
        Application.Restart()

    End Sub

    Private Sub DispayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DispayToolStripMenuItem.Click
        Dim strDisplay As String

        ' Cancel returns "", which IsNumeric rejects, so nothing is written. CInt rounds decimals
        ' to even, so "2.5" is saved as 2.
        strDisplay = InputBox("Enter Display Time (in milli seconds)...", "Display Time", "1")

        If IsNumeric(strDisplay) = True Then
            clsAppConfigSettings.WriteSetting("DisplayTime", CInt(strDisplay))
        End If
    End Sub

    Private Sub PollingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollingToolStripMenuItem.Click
        Dim strPolling As String

        ' The same rules apply: non-numeric input writes nothing, and decimals are rounded by CInt
        ' before saving.
        strPolling = InputBox("Enter Polling Time (in seconds)...", "Polling Time", "100")

        If IsNumeric(strPolling) = True Then
            clsAppConfigSettings.WriteSetting("PollingTime", CInt(strPolling))
        End If

    End Sub

    Private Sub TimeoutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeoutToolStripMenuItem1.Click
        Dim strTimeOut As String

        ' Cancel or non-numeric text leaves the stored TimeOut unchanged.
        strTimeOut = InputBox("Enter Timeout Time (in seconds)...", "Timeout Time", "10")

        If IsNumeric(strTimeOut) = True Then
            clsAppConfigSettings.WriteSetting("TimeOut", CInt(strTimeOut))
        End If
    End Sub

    Private Sub EntrySwitchChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntrySwitchChannelToolStripMenuItem.Click
        Dim strSwitchPort As String

        ' The channel number is saved as an integer. Non-numeric text, such as "A1", is ignored.
        strSwitchPort = InputBox("Enter Switch Input Port...", "Switch Input Port", "1")

        If IsNumeric(strSwitchPort) = True Then
            clsAppConfigSettings.WriteSetting("SwitchPort", CInt(strSwitchPort))
        End If

    End Sub

    Private Sub StopperChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopperChannelToolStripMenuItem.Click
        Dim strGatePort As String

        ' The channel number is saved as an integer. Non-numeric text is ignored.
        strGatePort = InputBox("Enter Stopper Output Port...", "Stopper Output Port", "1")

        If IsNumeric(strGatePort) = True Then
            clsAppConfigSettings.WriteSetting("GatePort", CInt(strGatePort))
        End If

    End Sub

    Private Sub WarningChannelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WarningChannelToolStripMenuItem.Click
        Dim strWarningPort As String

        ' The channel number is saved as an integer. Non-numeric text is ignored.
        strWarningPort = InputBox("Enter Warning Output Port...", "Warning Output Port", "1")

        If IsNumeric(strWarningPort) = True Then
            clsAppConfigSettings.WriteSetting("WarningPort", CInt(strWarningPort))
        End If
    End Sub

    Private Sub ComportNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComportNameToolStripMenuItem.Click
        Dim strCurrentTagName As String = clsAppConfigSettings.ReadSetting("TagPortName")
        strCurrentTagName = InputBox("Enter RFiD Serial Port Name...", "RFiD Serial Port Name", strCurrentTagName)
        ' Cancel returns "", so the stored port name is kept.
        If Not String.IsNullOrEmpty(strCurrentTagName) Then
            clsAppConfigSettings.WriteSetting("TagPortName", strCurrentTagName)
        End If
    End Sub

    Private Sub btnOpenGate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenGate.Click
        ' This label text replaces the one ControlGate just set.
        ControlGate(True)
        lblPrompt.Text = "Gate Open"
    End Sub

    Private Sub btnCloseGate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseGate.Click
        ControlGate(False)
        lblPrompt.Text = "Gate Close"
    End Sub

    Private Sub btnRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        Dim result As DialogResult = MessageBox.Show("You are about to restart the machine. Do you want to restart?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If (result = DialogResult.Yes) Then
            ' Asks Windows to reboot the machine after a two-second delay.
            Process.Start("shutdown", "-r -t 02")
        End If
    End Sub

    Private Sub m_tmrStart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_tmrStart.Tick
        ' Disabled first so the timer fires only once. From here, the handler owns the UI thread
        ' until m_blnExitMain is set.
        m_tmrStart.Enabled = False
        m_blnExitMain = False
        Try

            Do
                ' Repeats full cycles back to back. A short sleep and a DoEvents call between
                ' cycles let the close request and other events through.
                MainCycle()
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop Until m_blnExitMain

        Catch ex As Exception
            Logging("m_tmrStart_Tick - " & ex.Message)
        End Try
    End Sub

End Class
