''' <summary>
''' Start of the program: the settings that the other files read, and Sub Main.
''' </summary>
Module mdlStart
    ''' <summary>
    ''' Filled only by LoadSettings and read across the program; the connection dialogs overwrite
    ''' g_strConnectionString after saving. Port, baud and timing values stay text until their
    ''' readers convert them.
    ''' </summary>
    Public g_strConnectionString As String
    Public g_strFirstTimeRun As String
    Public gStrSoftwareVersion As String
    Public g_stringDBSetUpPass As String
    Public g_strSAPassword As String
    Public gStrDatabaseName As String
    Public gStrDBFileName As String
    Public gStrDBLogName As String
    Public g_strPresetDBFilePath As String
    Public g_strPresetDBLogPath As String
    Public gStrDBFilePath As String
    Public gStrDBLogPath As String
    Public gStrCreateDBFilePath As String
    Public gStrCreateTableFilePath As String
    Public g_strTagPortName As String
    Public g_strTagBaud As String
    Public g_strTagDatabits As String
    Public g_strTagParity As String
    Public g_strTagStopBits As String
    Public g_strRFIDLength As String
    Public g_strAdamPortName As String
    Public g_strSwitchPort As String
    Public g_strGatePort As String
    Public g_strWarningPort As String
    Public g_strPollingTime As String
    Public g_strDisplayTime As String
    Public g_strTimeOut As String

    ''' <summary>
    ''' Kept at module level so MainForm_Disposed can detach the main form from the context.
    ''' </summary>
    Private m_context As ApplicationContext
    ''' <summary>
    ''' WithEvents lets the Handles clause on m_tmrExit_Tick receive its ticks.
    ''' </summary>
    Private WithEvents m_tmrExit As Timer

    Sub Main()
        ' Settings must load first, because the connection test below uses the saved connection
        ' string.
        LoadSettings()
        ' Only a database that answers leads to the main form. Otherwise CheckFirstTimeRun gets
        ' False, and Main ends when it returns.
        If clsGeneralMethods.ConnectToDatabase(g_strConnectionString) Then
            m_context = New ApplicationContext(New frmKnockingBoxAuto_Adam)
            ' Under Mono the quit that closing the window posts goes to the closed window and is lost,
            ' and Application.Exit (and Restart) closes it without FormClosed, so once the window is
            ' disposed a timer ends the message loop (again after the form's own cycle, which pumps
            ' messages itself, has returned).
            m_tmrExit = New Timer With {.Interval = 500}
            ' The handler is attached before Run starts the loop, so disposal of the form at any
            ' point reaches it.
            AddHandler m_context.MainForm.Disposed, AddressOf MainForm_Disposed
            Application.Run(m_context)
            ' Run returns once the timer ends the loop, and the timer is disposed only then.
            m_tmrExit.Dispose()
        Else
            CheckFirstTimeRun(False)
        End If
    End Sub

    Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As EventArgs)
        ' Clearing MainForm detaches the disposed form from the context, while the message loop
        ' keeps running until the timer fires.
        m_context.MainForm = Nothing
        ' The tick comes 500 ms later on the UI thread, after the form's own message cycle has
        ' returned.
        m_tmrExit.Start()
    End Sub

    Private Sub m_tmrExit_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tmrExit.Tick
        ' ExitThread ends Application.Run on this thread, so Main carries on and disposes the
        ' timer.
        Application.ExitThread()
    End Sub

    ''' <summary>
    ''' Reads every global from the program's settings.
    ''' </summary>
    Public Sub LoadSettings()
        ' Keys must match those the dialogs write: both save "ConnectionString", so a new
        ' connection is used the next time this runs.
        g_strConnectionString = clsAppConfigSettings.ReadSetting("ConnectionString")
        g_strFirstTimeRun = clsAppConfigSettings.ReadSetting("FirstRun")
        gStrSoftwareVersion = clsAppConfigSettings.ReadSetting("SoftwareVersion")
        g_stringDBSetUpPass = clsAppConfigSettings.ReadSetting("DBSetUpPass")
        g_strSAPassword = clsAppConfigSettings.ReadSetting("SAPassword")
        gStrDatabaseName = clsAppConfigSettings.ReadSetting("DatabaseName")
        gStrDBFileName = clsAppConfigSettings.ReadSetting("DBFileName")
        gStrDBLogName = clsAppConfigSettings.ReadSetting("DBLogName")
        g_strPresetDBFilePath = clsAppConfigSettings.ReadSetting("PresetDBFilePath")
        g_strPresetDBLogPath = clsAppConfigSettings.ReadSetting("PresetDBLogPath")
        gStrDBFilePath = clsAppConfigSettings.ReadSetting("DBFilePath")
        gStrDBLogPath = clsAppConfigSettings.ReadSetting("DBLogPath")
        gStrCreateDBFilePath = clsAppConfigSettings.ReadSetting("CreateDBFilePath")
        gStrCreateTableFilePath = clsAppConfigSettings.ReadSetting("CreateTableFilePath")
        g_strTagPortName = clsAppConfigSettings.ReadSetting("TagPortName")
        g_strTagBaud = clsAppConfigSettings.ReadSetting("TagBaud")
        g_strTagDatabits = clsAppConfigSettings.ReadSetting("TagDatabits")
        g_strTagParity = clsAppConfigSettings.ReadSetting("TagParity")
        g_strTagStopBits = clsAppConfigSettings.ReadSetting("TagStopBits")
        g_strRFIDLength = clsAppConfigSettings.ReadSetting("RFIDLength")
        g_strAdamPortName = clsAppConfigSettings.ReadSetting("AdamPortName")
        g_strSwitchPort = clsAppConfigSettings.ReadSetting("SwitchPort")
        g_strGatePort = clsAppConfigSettings.ReadSetting("GatePort")
        g_strWarningPort = clsAppConfigSettings.ReadSetting("WarningPort")
        g_strPollingTime = clsAppConfigSettings.ReadSetting("PollingTime")
        g_strDisplayTime = clsAppConfigSettings.ReadSetting("DisplayTime")
        g_strTimeOut = clsAppConfigSettings.ReadSetting("TimeOut")
    End Sub

    Public Sub Logging(ByVal strMessage As String)
        ' Every message goes to the log under the fixed source "Knocking Box".
        clsGeneralMethods.WriteToLogFile("Knocking Box", strMessage)
    End Sub

End Module
