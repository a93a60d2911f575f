''' <summary>
''' Sub Main and the setup dialogs, answered as a user would. Each test starts from the settings file
''' as it was and puts it back afterwards.
''' </summary>
<Collection("Database")>
Public Class StartupTests
    Implements IDisposable

    ''' <summary>
    ''' Shared by every class in the "Database" collection; in this class only the main-window test
    ''' asks it for its database and connection string.
    ''' </summary>
    Private ReadOnly m_fx As DatabaseFixture
    ''' <summary>
    ''' The settings file sits beside the assembly that holds mdlStart, which makes it the
    ''' application configuration file of the program under test.
    ''' </summary>
    Private ReadOnly m_strConfig As String = GetType(mdlStart).Assembly.Location & ".config"
    ''' <summary>
    ''' Text of the settings file before the test; Dispose writes it back unchanged.
    ''' </summary>
    Private ReadOnly m_strSaved As String
    Private ReadOnly m_strInstance As String = Environment.MachineName & "\CYROFEN"

    Public Sub New(ByVal fx As DatabaseFixture)
        m_fx = fx
        ' xUnit builds a new instance for each test, so this snapshot is taken before that test
        ' writes any setting.
        m_strSaved = File.ReadAllText(m_strConfig)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The file is written back before LoadSettings runs, so the settings loaded for the next
        ' test are the ones from before this test, not those it wrote.
        File.WriteAllText(m_strConfig, m_strSaved)
        LoadSettings()
    End Sub

    ' A first run with the create script copied under a new database name.
    Private Function FirstRunOf(ByVal strVersion As String) As String
        ' A fresh name on each call, "KbStart" plus the first 8 hex digits of a new GUID, so a
        ' database left by an earlier run does not clash with this one.
        Dim strName As String = "KbStart" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim strScript As String = Path.Combine(Path.GetTempPath(), strName & ".sql")
        ' The temp copy of the create script has every "[KnockingBox]" replaced by the new
        ' bracketed name; a script that names its database any other way would still create it
        ' under the old name.
        File.WriteAllText(strScript, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CreateDatabase.sql")).Replace("[KnockingBox]", "[" & strName & "]"))
        ' These settings put Main on its first-run path: FirstRun "1", no connection string, and
        ' the scripts and name to use; the version text decides which setup dialogs follow.
        clsAppConfigSettings.WriteSetting("CreateDBFilePath", strScript)
        clsAppConfigSettings.WriteSetting("CreateTableFilePath", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CreateTables.sql"))
        clsAppConfigSettings.WriteSetting("DatabaseName", strName)
        clsAppConfigSettings.WriteSetting("SoftwareVersion", strVersion)
        clsAppConfigSettings.WriteSetting("FirstRun", "1")
        clsAppConfigSettings.WriteSetting("ConnectionString", "")
        ' Returned so the caller can check that the saved connection string names this database.
        Return strName
    End Function

    ''' <summary>
    ''' Fill step for the lost-connection dialog: it chooses to create a new database and gives the
    ''' data and log file paths that choice needs.
    ''' </summary>
    Private Shared Sub ChooseCreateNewDatabase(ByVal frm As Form)
        Dim lost As frmDatabaseConnectionLost = DirectCast(frm, frmDatabaseConnectionLost)
        lost.radCreateNewDB.Checked = True
        lost.txtDBFilePath.Text = "C:\KnockingBox\Station.mdf"
        lost.txtDBLogPath.Text = "C:\KnockingBox\Station_log.ldf"
    End Sub

    ''' <summary>
    ''' Passes only when setup has finished: FirstRun is back to "0", the saved connection string
    ''' begins with the expected server and catalog, and a connection with it succeeds. Only the
    ''' start is compared because the rest of the string is not fixed here.
    ''' </summary>
    Private Sub AssertSetUp(ByVal strServer As String, ByVal strName As String)
        Assert.Equal("0", clsAppConfigSettings.ReadSetting("FirstRun"))
        Dim strConnection As String = clsAppConfigSettings.ReadSetting("ConnectionString")
        Assert.StartsWith("Data Source=" & strServer & ";Initial Catalog=" & strName & ";", strConnection)
        Assert.True(clsGeneralMethods.ConnectToDatabase(strConnection))
    End Sub

    <Fact>
    Public Sub FirstRunOfTheSingleEditionCreatesTheDatabaseOnTheInstanceAndAsksForARestart()
        ' With the "single" version no server dialog appears; the database goes on the local
        ' instance held in m_strInstance.
        Dim strName As String = FirstRunOf("single")
        ' Each answerer answers a dialog by its title as Main shows it; all are created inside the
        ' UI-thread action and disposed before that action returns.
        DialogAnswerer.OnUiThread(Sub()
            Using lost As New DialogAnswerer("Database Connection Settings", "OK", fill:=AddressOf ChooseCreateNewDatabase),
                  password As New DialogAnswerer("Password required!", "OK", "knockbox"),
                  done As New DialogAnswerer("Create New Database", "OK"),
                  restart As New DialogAnswerer("Restart Program", Nothing)
                mdlStart.Main()
                ' Checked before End Using disposes the answerer; a count of one shows Main
                ' reached the restart prompt exactly once.
                Assert.Equal(1, restart.Answered)
            End Using
                                       End Sub)
        ' Runs after the UI-thread action has returned, that is, after Main has ended.
        AssertSetUp(m_strInstance, strName)
    End Sub

    <Fact>
    Public Sub FirstRunOfAnotherEditionCreatesTheDatabaseOnTheServerTheUserNames()
        Dim strName As String = FirstRunOf("enterprise")
        ' The create dialog must already hold the database name from the settings; the server is
        ' set to the local instance so AssertSetUp can find the result there.
        Dim fill As Action(Of Form) = Sub(frm)
                                          Dim enterprise As frmDatabaseEnterprise = DirectCast(frm, frmDatabaseEnterprise)
                                          Assert.Equal(strName, enterprise.txtDatabase.Text)
                                          enterprise.txtServer.Text = m_strInstance
                                          enterprise.txtUser.Text = "sa"
                                          enterprise.txtPassword.Text = "secret"
                                      End Sub
        DialogAnswerer.OnUiThread(Sub()
            Using lost As New DialogAnswerer("Database Connection Settings", "OK", fill:=AddressOf ChooseCreateNewDatabase),
                  password As New DialogAnswerer("Password required!", "OK", "knockbox"),
                  create As New DialogAnswerer("Create Database", "Create", fill:=fill),
                  done As New DialogAnswerer("Create New Database", "OK"),
                  restart As New DialogAnswerer("Restart Program", Nothing)
                mdlStart.Main()
                ' One answer from the create dialog shows this edition took the server dialog that
                ' the single edition skips.
                Assert.Equal(1, create.Answered)
                Assert.Equal(1, restart.Answered)
            End Using
                                       End Sub)
        AssertSetUp(m_strInstance, strName)
    End Sub

    <Fact>
    Public Sub StartWithALostConnectionOffersToReconfigureItAndSavesTheNewOne()
        ' Not a first run, and a connection string to a catalog named "Gone", so Main has no
        ' working connection and shows the lost-connection dialog instead of setup.
        clsAppConfigSettings.WriteSetting("FirstRun", "0")
        clsAppConfigSettings.WriteSetting("ConnectionString", "Data Source=" & m_strInstance & ";Initial Catalog=Gone;Persist Security Info=True;User ID=sa;Password=x")
        ' Filled on the UI thread by the lost dialog's fill step and checked only after that
        ' thread's action returns.
        Dim strShown As String = ""
        Dim fill As Action(Of Form) = Sub(frm)
                                          Dim connection As frmDatabaseConnection = DirectCast(frm, frmDatabaseConnection)
                                          connection.txtServer.Text = m_strInstance
                                          connection.txtDatabase.Text = "KnockingBox"
                                          connection.txtUser.Text = "sa"
                                          connection.txtPassword.Text = "secret"
                                      End Sub
        DialogAnswerer.OnUiThread(Sub()
            ' This fill only reads the label and leaves the dialog's choice as it is; that choice
            ' leads to the connection dialog answered with Save, not to database creation.
            Using lost As New DialogAnswerer("Database Connection Settings", "OK", fill:=Sub(frm) strShown = DirectCast(frm, frmDatabaseConnectionLost).lblText.Text),
                  password As New DialogAnswerer("Password required!", "OK", "knockbox"),
                  connection As New DialogAnswerer("Database Connection - ", "Save", fill:=fill),
                  saved As New DialogAnswerer("Database Settings", "OK"),
                  restart As New DialogAnswerer("Restart Program", Nothing)
                mdlStart.Main()
                Assert.Equal(1, restart.Answered)
            End Using
                                       End Sub)
        Assert.StartsWith("System can not connect to Database Server.", strShown)
        ' The saved string points at the KnockingBox database entered in the connection dialog.
        AssertSetUp(m_strInstance, "KnockingBox")
    End Sub

    <Fact>
    Public Sub StartWithTheDatabaseOpensTheMainWindowUntilTheApplicationExits()
        ' Main gets a connection string that works, so it skips every setup dialog and opens the
        ' main window.
        m_fx.UseDatabase()
        clsAppConfigSettings.WriteSetting("ConnectionString", m_fx.ConnectionString)
        ' Port names come from the environment, so the test uses whatever ports the machine has;
        ' the RFiD label check reads the same variable.
        clsAppConfigSettings.WriteSetting("AdamPortName", Environment.GetEnvironmentVariable("KB_ADAM_PORT"))
        clsAppConfigSettings.WriteSetting("TagPortName", Environment.GetEnvironmentVariable("KB_RFID_PORT"))
        Dim main As frmKnockingBoxAuto_Adam = Nothing
        ' Set only by the watchdog, so it is True only if Main was still running twenty seconds
        ' in.
        Dim blnStillRunning As Boolean = False
        DialogAnswerer.OnUiThread(Sub()
            ' While the window's cycle runs, the program exits as Application.Restart does. Should Sub
            ' Main go on running, the watchdog ends its message loop: the test fails, not hangs.
            Using helper As New Control, tmrExit As New Timer With {.Interval = 1000}, watchdog As New Timer With {.Interval = 20000}
                ' Reading Handle creates the helper's window on this thread; the watchdog posts
                ' its quit to that handle.
                Dim hHelper As IntPtr = helper.Handle
                AddHandler tmrExit.Tick, Sub()
                                             tmrExit.Stop()
                                             ' The main form is taken before Application.Exit
                                             ' closes it, so its title and labels can still be
                                             ' checked after Main returns.
                                             main = Application.OpenForms.OfType(Of frmKnockingBoxAuto_Adam)().FirstOrDefault()
                                             Application.Exit()
                                         End Sub
                AddHandler watchdog.Tick, Sub()
                                              watchdog.Stop()
                                              blnStillRunning = True
                                              RunningForm.PostQuit(hHelper)
                                          End Sub
                ' The exit fires after one second and the watchdog after twenty; the watchdog acts
                ' only if Main has not returned by then.
                tmrExit.Start()
                watchdog.Start()
                mdlStart.Main()
                ' The quit that Application.Exit posts besides would end the next test's first dialog
                ' (the program itself ends here).
                Application.DoEvents()
            End Using
                                       End Sub)
        Assert.False(blnStillRunning, "Sub Main went on running after Application.Exit")
        ' The title and the port, computer name and address labels show what the main window
        ' filled in while it was open.
        Assert.Equal("Knocking Box     Version - 1.0.0.0", main.Text)
        Assert.Equal("RFiD Reader : " & Environment.GetEnvironmentVariable("KB_RFID_PORT"), main.lblRFiDPort.Text)
        Assert.Equal("Computer Name : " & Environment.MachineName, main.lblComputerName.Text)
        Assert.Equal("IP Address : " & clsNetwork.GetMachineIPAddress, main.lblIPAddress.Text)
        Assert.StartsWith("RFiD History : ", main.lblMsg.Text)
    End Sub

End Class
