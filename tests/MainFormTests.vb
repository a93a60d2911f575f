Imports System.Threading
Imports System.Threading.Tasks

''' <summary>
''' The station's devices as the run script starts them (the ADAM-4050 module and the RFID reader on
''' pseudo-terminals, the `shutdown` stand-in), driven and read from the test.
''' </summary>
Friend Module Devices
    ''' <summary>
    ''' One limit shared by every wait here. WaitFor, the window's load, Run's reply and Dispose's
    ''' join each give up after 20 seconds, so a stuck window fails a test instead of hanging the
    ''' run.
    ''' </summary>
    Public ReadOnly Timeout As TimeSpan = TimeSpan.FromSeconds(20)

    ''' <summary>
    ''' Device paths and the shutdown log come from the environment. An unset or empty variable
    ''' throws at once, so a run outside the script fails with the variable's name instead of a
    ''' later file error.
    ''' </summary>
    Public Function Env(ByVal strName As String) As String
        Dim strValue As String = Environment.GetEnvironmentVariable(strName)
        If String.IsNullOrEmpty(strValue) Then Throw New InvalidOperationException(strName & " is not set: run the tests with run.sh")
        Return strValue
    End Function

    ''' <summary>The module's inputs: one 0/1 character per input, input 0 first.</summary>
    Public Sub SetInputs(ByVal strBits As String)
        ' The whole file is replaced with one line each time; "0111111" sets input 0 to 0 and
        ' inputs 1 to 6 to 1.
        File.WriteAllText(Env("KB_ADAM_INPUTS"), strBits & vbLf)
    End Sub

    ''' <summary>The module's output channel: "1" on, "0" off ("" while the module rewrites its file).</summary>
    Public Function Output(ByVal intChannel As Integer) As String
        ' Trim drops the trailing line feed. A channel past the end of the text, as while the file
        ' is rewritten, gives "" instead of throwing, so a WaitFor comparing with "0" or "1" just
        ' polls again. With "1011", channel 1 gives "0" and channel 5 gives "".
        Dim strBits As String = File.ReadAllText(Env("KB_ADAM_OUTPUTS")).Trim()
        Return If(strBits.Length > intChannel, strBits(intChannel).ToString(), "")
    End Function

    ''' <summary>Sets an output through the program's driver (before a window polls the module).</summary>
    Public Sub SetOutput(ByVal intChannel As Integer, ByVal blnOn As Boolean)
        ' Goes through the program's own driver, so the outputs file is written as the window
        ' would write it. The driver is disposed after the single call.
        Using adam As New ADAM4050.clsADAM4050
            adam.SendIO(intChannel, blnOn)
        End Using
    End Sub

    ''' <summary>The reader sends a tag: its text, then the end trigger (character 3).</summary>
    Public Sub SendTag(ByVal strTag As String)
        ' FileMode.Open does not create the path, so the reader's terminal must already exist. A
        ' tag "982abc" goes out as seven ASCII bytes, the last being the trigger.
        Using fs As New FileStream(Env("KB_RFID_READER"), FileMode.Open, FileAccess.Write)
            Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(strTag & ChrW(3))
            fs.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Polls every 50 ms on the calling thread, so conditions that read the window must go through
    ''' RunningForm.Run. Past Timeout the failed assertion throws and ends the loop.
    ''' </summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal strWhat As String)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If sw.Elapsed > Timeout Then Assert.True(False, "Timed out waiting for " & strWhat)
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Fifteen characters: "982" plus the first 12 hex digits of a new GUID, so each test's tags
    ''' differ from those already in the shared database.
    ''' </summary>
    Public Function NewTag() As String
        Return "982" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    ''' <summary>
    ''' The row count is how the tests wait for, and check, the window's save of a tag.
    ''' </summary>
    Public Function Records(ByVal strTag As String) As DataTable
        Return clsDbKNOCKINGBOX.GetDataTable(New SqlParameter("@fldKnockingBoxRFID", strTag))
    End Function

    ''' <summary>
    ''' True once kbRFiDBuffer holds at least one row whose scanned data equals the tag.
    ''' </summary>
    Public Function Buffered(ByVal strTag As String) As Boolean
        Return clsDbkbRFiDBuffer.GetDataTable(New SqlParameter("@ScannedData", strTag)).Rows.Count > 0
    End Function
End Module

''' <summary>
''' The main window as Sub Main runs it (Application.Run) on the tests' window thread, so that its cycle
''' (a timer tick with DoEvents loops) runs while the test drives the devices. The gate starts open and
''' the warning off, so that each change the window makes shows on the module's outputs.
''' </summary>
Friend Class RunningForm
    Implements IDisposable

    ''' <summary>
    ''' Set only after the window has loaded. Its controls are read and changed through Run, on the
    ''' window's thread.
    ''' </summary>
    Public ReadOnly Form As frmKnockingBoxAuto_Adam
    ''' <summary>
    ''' The window thread's work. It completes once Application.Run returns and the saved invoke
    ''' control is put back; Dispose waits for this.
    ''' </summary>
    Private ReadOnly m_run As Task
    ''' <summary>
    ''' Handle of a helper control made on the window thread. PostQuit targets it when the window's
    ''' own quit is lost.
    ''' </summary>
    Private m_hHelper As IntPtr
    ' Mono's WindowsFormsSynchronizationContext posts to one control, made on the first thread of the
    ' process that used windows; should that not be the tests' window thread, what the tag reader's
    ' port posts would wait there for ever. As when the program runs alone, it posts to the window's thread.
    Private Shared ReadOnly s_fiInvokeControl As Reflection.FieldInfo =
        GetType(WindowsFormsSynchronizationContext).GetField("invoke_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)

    ''' <summary>
    ''' The gate output is set on and the warning off before the window exists, so a later "0" on
    ''' the gate channel can only come from the window. Then the window thread starts, and the load
    ''' and the first prompt are awaited in turn.
    ''' </summary>
    Public Sub New()
        SetOutput(CInt(g_strGatePort), True)
        SetOutput(CInt(g_strWarningPort), False)
        Dim loaded As New ManualResetEventSlim()
        Dim frm As frmKnockingBoxAuto_Adam = Nothing
        ' Task.Run keeps the constructor from blocking while Application.Run loops; the body runs
        ' through DialogAnswerer.OnUiThread.
        m_run = Task.Run(Sub() DialogAnswerer.OnUiThread(Sub()
                                                              ' If the named field is missing, GetField gives
                                                              ' Nothing and each ?. skips the swap. The old value
                                                              ' is put back after the window ends.
                                                              Dim objSaved As Object = s_fiInvokeControl?.GetValue(Nothing)
                                                              ' Reading Handle makes the helper's window on this
                                                              ' thread, so posts through the invoke control and
                                                              ' PostQuit land here. The helper is disposed only
                                                              ' after Application.Run returns.
                                                              Using helper As New Control
                                                                  m_hHelper = helper.Handle
                                                                  s_fiInvokeControl?.SetValue(Nothing, helper)
                                                                  frm = New frmKnockingBoxAuto_Adam
                                                                  ' frm is assigned before Application.Run, and Load
                                                                  ' fires inside that call, so frm is set by the time
                                                                  ' the test thread is released.
                                                                  AddHandler frm.Load, Sub() loaded.Set()
                                                                  Application.Run(frm)
                                                              End Using
                                                              s_fiInvokeControl?.SetValue(Nothing, objSaved)
                                                          End Sub))
        Assert.True(loaded.Wait(Timeout), "The window did not load")
        Form = frm
        ' A constructor that throws leaves the Using block with nothing to dispose. The window is
        ' therefore closed and its thread joined here before the exception goes on.
        Try
            ' The cycle starts on the first tick of the window's start timer.
            WaitFor(Function() Run(Function() frm.lblPrompt.Text = "Waiting for switch..."), "the cycle to start")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ' In this test process (not when the program runs alone), Mono's Application.Run does not return
    ' when the window closes inside the cycle's DoEvents loops: the quit is lost. So that the window
    ' thread that the tests share goes on, one is posted to another window of that thread.
    Public Shared Sub PostQuit(ByVal hWnd As IntPtr)
        ' XplatUI and Msg are internal to the forms library, so the PostMessage overload is found
        ' by reflection with its exact parameter types. If the type or method is absent, post is
        ' Nothing and nothing is posted.
        Dim asm As Reflection.Assembly = GetType(Form).Assembly
        Dim typMsg As Type = asm.GetType("System.Windows.Forms.Msg")
        Dim post As Reflection.MethodInfo = asm.GetType("System.Windows.Forms.XplatUI")?.GetMethod("PostMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static, Nothing,
                                                                                                  {GetType(IntPtr), typMsg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        ' Invoke needs the argument in the method's own enum type, so the message number is boxed
        ' as Msg with Enum.ToObject.
        post?.Invoke(Nothing, {hWnd, [Enum].ToObject(typMsg, &H12), IntPtr.Zero, IntPtr.Zero})
    End Sub

    ''' <summary>Runs code on the window's thread and returns its result.</summary>
    Public Function Run(Of T)(ByVal fn As Func(Of T)) As T
        ' BeginInvoke queues fn on the window's thread. Waiting on the handle with Timeout first
        ' means a window that never answers fails the test instead of blocking in EndInvoke, which
        ' then returns fn's result cast to T.
        Dim ar As IAsyncResult = Form.BeginInvoke(fn)
        Assert.True(ar.AsyncWaitHandle.WaitOne(Timeout), "The window did not answer")
        Return CType(Form.EndInvoke(ar), T)
    End Function

    ''' <summary>
    ''' Wraps the action in a function returning True, so the caller waits until the action has
    ''' finished.
    ''' </summary>
    Public Sub Run(ByVal act As Action)
        Run(Function()
                act()
                Return True
            End Function)
    End Sub

    ''' <summary>Trips the entry switch until the window closes the gate, then releases it.</summary>
    Public Sub TripSwitch()
        ' Input 0 goes to 0 and stays there until the gate channel reads "0", so the trip is seen
        ' however the window's polls are timed. Then all inputs return to 1.
        SetInputs("0111111")
        WaitFor(Function() Output(CInt(g_strGatePort)) = "0", "the gate to close")
        SetInputs("1111111")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Close is queued only while the window thread runs and the form is alive. BeginInvoke
            ' on a form whose handle is gone throws InvalidOperationException, which is ignored.
            If Not m_run.IsCompleted AndAlso Not Form.IsDisposed Then Form.BeginInvoke(New Action(AddressOf Form.Close))
        Catch ex As InvalidOperationException ' the window is already gone
        End Try
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Stops when the thread ends, at Timeout, or after one second once the form is disposed. A
        ' window closed inside the cycle is disposed while its thread goes on, so the loop stops
        ' after about a second and the quit is posted below.
        Do Until m_run.IsCompleted OrElse (Form.IsDisposed AndAlso sw.Elapsed.TotalSeconds > 1) OrElse sw.Elapsed > Timeout
            Thread.Sleep(50)
        Loop
        If Not m_run.IsCompleted Then PostQuit(m_hHelper)
        ' Waiting on the task's handle, unlike Task.Wait, does not throw if the window thread
        ' faulted.
        CType(m_run, IAsyncResult).AsyncWaitHandle.WaitOne(Timeout)
    End Sub
End Class

''' <summary>
''' The main window's jobs, run as the program runs them against the device and database stand-ins.
''' </summary>
<Collection("Database")>
Public Class MainFormTests
    Implements IDisposable

    Private ReadOnly m_fx As DatabaseFixture

    ''' <summary>
    ''' xUnit makes one instance per test. Settings are reloaded and the connection set, device
    ''' ports come from the environment, timings are short, and all inputs start at 1 so no switch
    ''' is tripped when a window starts.
    ''' </summary>
    Public Sub New(ByVal fx As DatabaseFixture)
        m_fx = fx
        LoadSettings()
        fx.UseDatabase()
        g_strAdamPortName = Env("KB_ADAM_PORT")
        g_strTagPortName = Env("KB_RFID_PORT")
        g_strPollingTime = "20"
        g_strDisplayTime = "50"
        g_strTimeOut = "20"
        SetInputs("1111111")
    End Sub

    ''' <summary>
    ''' Undoes what a test changed, such as the timeout of "1" in the no-tag test, and releases the
    ''' inputs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SetInputs("1111111")
        LoadSettings()
        m_fx.UseDatabase()
    End Sub

    ''' <summary>
    ''' Reads each grid row's fldKnockingBoxRFID cell; callers run it on the window thread through
    ''' Run.
    ''' </summary>
    Private Shared Function GridTags(ByVal frm As frmKnockingBoxAuto_Adam) As List(Of String)
        Return frm.dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("fldKnockingBoxRFID").Value)).ToList()
    End Function

    <Fact>
    Public Sub Cycle_SwitchThenTag_ClosesGateSavesRecordAndOpensGate()
        Dim strTag As String = NewTag()
        Using running As New RunningForm
            running.TripSwitch()
            SendTag(strTag)
            ' Waits in the order of the cycle: the record is saved, the gate reopens, then the
            ' grid shows the tag.
            WaitFor(Function() Records(strTag).Rows.Count = 1, "the record")
            WaitFor(Function() Output(CInt(g_strGatePort)) = "1", "the gate to open")
            WaitFor(Function() running.Run(Function() GridTags(running.Form).Contains(strTag)), "the tag in the grid")
        End Using
        ' Read after the window has closed. The flag is stored as text, and only the date part of
        ' the time is compared.
        Dim dr As DataRow = Records(strTag).Rows(0)
        Assert.Equal("False", CStr(dr("fldNLISException")))
        Assert.Equal(Today, CDate(dr("fldKnockingBoxDateTime")).Date)
    End Sub

    <Fact>
    Public Sub Cycle_TagWithNLISException_WarnsShowsDialogAndKeepsActionAndInstructions()
        Dim strTag As String = NewTag()
        ' Characters 3 to 10, after the "982" prefix, make the status unique per test: tag
        ' "9820123456789ab" gives "S01234567".
        Dim strStatus As String = "S" & strTag.Substring(3, 8)
        ' This row and the NLISTesting row below share the status and program "PRG1". The second
        ' row carries the action and instructions the window is expected to show and save.
        clsDbNLISExceptions.Insert("EU", "NLIS" & strTag, strTag, strStatus, "PRG1", Today)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand("INSERT INTO NLISTesting (fldNLISTestingstatusCode, fldNLISTestingProgram, fldNLISTestingAction, fldNLISTestingInstructions) " &
                                              "VALUES (@Status, @Program, @Action, @Instructions)", scConnection)
                scCommand.Parameters.AddWithValue("@Status", strStatus)
                scCommand.Parameters.AddWithValue("@Program", "PRG1")
                scCommand.Parameters.AddWithValue("@Action", "Hold")
                scCommand.Parameters.AddWithValue("@Instructions", "Call the vet")
                scCommand.ExecuteNonQuery()
            End Using
        End Using

        Dim intWarning As Integer = CInt(g_strWarningPort)
        Dim astrShown As String() = Nothing
        Dim strWarningWhileShown As String = Nothing
        Dim answer As DialogAnswerer
        Using running As New RunningForm
            ' Made on the window thread through Run. The callback records the dialog's two text
            ' boxes and the warning channel while the dialog shows.
            answer = running.Run(Function() New DialogAnswerer("NLIS Exception", "OK",
                                                               fill:=Sub(frm)
                                                                         Dim dlg As frmNLISException = DirectCast(frm, frmNLISException)
                                                                         astrShown = {dlg.txtAction.Text, dlg.txtInstructions.Text}
                                                                         strWarningWhileShown = Output(intWarning)
                                                                     End Sub))
            running.TripSwitch()
            SendTag(strTag)
            WaitFor(Function() Records(strTag).Rows.Count = 1, "the record")
            WaitFor(Function() Output(CInt(g_strGatePort)) = "1", "the gate to open")
            ' Disposed on the window thread it was made on, before the window closes.
            running.Run(Sub() answer.Dispose())
        End Using
        Assert.Equal(1, answer.Answered)
        Assert.Equal({"Hold", "Call the vet"}, astrShown)
        Assert.Equal("1", strWarningWhileShown)
        Assert.Equal("0", Output(intWarning))
        Dim dr As DataRow = Records(strTag).Rows(0)
        Assert.Equal("True", CStr(dr("fldNLISException")))
        Assert.Equal("Hold", CStr(dr("fldNLISTestingAction")))
        Assert.Equal("Call the vet", CStr(dr("fldNLISTestingInstructions")))
    End Sub

    <Fact>
    Public Sub Cycle_NoTagBeforeTimeout_RecordsTheNextSerialNumber()
        ' With a timeout of "1" and no tag sent, the cycle records the next serial number. A
        ' stored 41 means a record under "42" and a stored "42" afterwards.
        g_strTimeOut = "1"
        Dim dblSerial As Double = CDbl(clsDbCONFIG.GetValue("RFiDSerialNumber"))
        Dim strNext As String = CStr(dblSerial + 1)
        Using running As New RunningForm
            running.TripSwitch()
            WaitFor(Function() Records(strNext).Rows.Count = 1, "the record of serial number " & strNext)
            WaitFor(Function() Output(CInt(g_strGatePort)) = "1", "the gate to open")
        End Using
        Assert.Equal(strNext, clsDbCONFIG.GetValue("RFiDSerialNumber"))
    End Sub

    <Fact>
    Public Sub Cycle_ShortReadsAndRecordedTagsAreNotUsed_GoodReadsAreBuffered()
        ' Ten characters, too short to be used: neither recorded nor buffered.
        Dim strShort As String = NewTag().Substring(0, 10)
        Dim strRecorded As String = NewTag()
        Dim strFresh As String = NewTag()
        ' Already recorded, so reading it again buffers it without a new record. The gate stays
        ' closed until the fresh tag arrives.
        clsDbKNOCKINGBOX.Insert(strRecorded, "", 0S, "", "", False, "False", "", "", Now, Nothing, Nothing, Nothing)
        Using running As New RunningForm
            running.TripSwitch()
            SendTag(strShort)
            SendTag(strRecorded)
            WaitFor(Function() Buffered(strRecorded), "the recorded tag in kbRFiDBuffer")
            Assert.Equal("0", Output(CInt(g_strGatePort)))
            SendTag(strFresh)
            WaitFor(Function() Records(strFresh).Rows.Count = 1, "the record of the fresh tag")
            WaitFor(Function() Output(CInt(g_strGatePort)) = "1", "the gate to open")
        End Using
        Assert.Equal(1, Records(strRecorded).Rows.Count)
        Assert.Equal(0, Records(strShort).Rows.Count)
        Assert.True(Buffered(strFresh))
        Assert.False(Buffered(strShort))
    End Sub

    <Fact>
    Public Sub Load_RemovesYesterdaysRecordsAndShowsTodaysHistory()
        Dim strYesterday As String = NewTag()
        Dim strToday As String = NewTag()
        Dim dtNow As Date = Now
        ' Drops the sub-second part, so the stored time and the expected "HH:mm:ss" text agree to
        ' the second.
        Dim dtToday As New Date(dtNow.Year, dtNow.Month, dtNow.Day, dtNow.Hour, dtNow.Minute, dtNow.Second)
        ' One day old: loading the window is expected to delete it and leave it out of the grid.
        clsDbKNOCKINGBOX.Insert(strYesterday, "", 0S, "", "", False, "False", "", "", dtToday.AddDays(-1), Nothing, Nothing, Nothing)
        clsDbKNOCKINGBOX.Insert(strToday, "", 0S, "", "", False, "True", "Hold", "Call the vet", dtToday, Nothing, Nothing, Nothing)
        Using running As New RunningForm
            Dim frm As frmKnockingBoxAuto_Adam = running.Form
            Assert.Equal({"RFiD tags", "Action", "Instruction", "Time"},
                         running.Run(Function() frm.dg.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText).ToArray()))
            ' Single throws unless exactly one grid row holds today's tag. Cells are compared by
            ' their formatted text.
            Dim astrRow As String() = running.Run(Function() frm.dg.Rows.Cast(Of DataGridViewRow)().
                                                      Where(Function(r) CStr(r.Cells(0).Value) = strToday).
                                                      Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.FormattedValue)).ToArray()).Single())
            Assert.Equal({strToday, "Hold", "Call the vet", dtToday.ToString("HH:mm:ss")}, astrRow)
            Assert.Equal("RFiD History : " & clsDbKNOCKINGBOX.GetCount(), running.Run(Function() frm.lblMsg.Text))
            Assert.DoesNotContain(strYesterday, running.Run(Function() GridTags(frm)))
        End Using
        ' Confirms the row was deleted from the table, not only hidden from the grid.
        Assert.False(clsDbKNOCKINGBOX.CheckRFiD(strYesterday))
    End Sub

    <Fact>
    Public Sub GateButtons_OpenAndCloseTheGate()
        Dim intGate As Integer = CInt(g_strGatePort)
        Using running As New RunningForm
            ' PerformClick runs on the window thread, and Run returns once the click has finished.
            running.Run(Sub() running.Form.btnCloseGate.PerformClick())
            WaitFor(Function() Output(intGate) = "0", "the gate to close")
            running.Run(Sub() running.Form.btnOpenGate.PerformClick())
            WaitFor(Function() Output(intGate) = "1", "the gate to open")
        End Using
    End Sub

    <Fact>
    Public Sub RestartButton_AskedYes_RunsShutdownRestart()
        Dim strLog As String = Env("KB_SHUTDOWN_LOG")
        ' Deleted first, so the file can exist afterwards only because of this click.
        If File.Exists(strLog) Then File.Delete(strLog)
        Using running As New RunningForm
            ' The untitled question is answered here, not by DialogAnswerer: its title "" would match every
            ' window, and it goes on looking while Mono's message box closes, then throws inside the click.
            running.Run(Sub()
                            ' Ticks every 100 ms on the window thread, including while the
                            ' question is shown modally, and looks for a visible untitled form
                            ' with a Yes button. It disposes itself before clicking, so it fires
                            ' once.
                            Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
                            AddHandler tmr.Tick, Sub()
                                                     Dim btnYes As Button = Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Visible AndAlso f.Text = "").
                                                         SelectMany(Function(f) f.Controls.OfType(Of Button)()).FirstOrDefault(Function(b) b.Text = "Yes")
                                                     If btnYes IsNot Nothing Then
                                                         tmr.Dispose()
                                                         btnYes.PerformClick()
                                                     End If
                                                 End Sub
                            tmr.Start()
                        End Sub)
            ' The click waits inside the question until the timer answers Yes.
            running.Run(Sub() running.Form.btnRestart.PerformClick())
        End Using
        WaitFor(Function() File.Exists(strLog), "the shutdown request")
        Assert.Equal("-r -t 02", File.ReadAllText(strLog).Trim())
    End Sub

    <Fact>
    Public Sub FileExit_ClosesTheWindow()
        Using running As New RunningForm
            running.Run(Sub() running.Form.ExitToolStripMenuItem.PerformClick())
            ' The window closes inside the cycle; Dispose then posts the lost quit.
            WaitFor(Function() running.Form.IsDisposed, "the window to close")
        End Using
    End Sub

End Class
