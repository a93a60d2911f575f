' Runs the startup database check and, on a first run, leads the user through either pointing the
' program at an existing SQL Server database or creating a new one. CheckFirstTimeRun reads the
' global first-run flag and chooses a dialog sequence; the module-level form and result fields
' carry each dialog's outcome to the next branch. For a "single" install it calls
' CreateDatabaseForSingle and then CreateTablesForSingle, and that order matters because the
' tables script runs against the new catalog. Both run script files read by GetFileContents, and
' success writes settings and asks for a restart.
Option Explicit On
Option Strict On
Option Infer On

Imports System.IO
Imports System.Data.SqlClient

Module mdlStartUpCheckFirstTimeRun
    ''' <summary>
    ''' Reused for each dialog in turn, so intResult always holds the result of the most recent
    ''' ShowDialog, which the If right after it reads.
    ''' </summary>
    Private frm As Form
    Private intResult As DialogResult

    Private tempArr() As String = Nothing
    Private strText As String = ""

    ''' <summary>
    ''' blnViewOnly decides whether cancelling ends the process: when True, every abort path only
    ''' leaves the Sub and the caller keeps running.
    ''' </summary>
    Sub CheckFirstTimeRun(ByVal blnViewOnly As Boolean)
        Try
            ' A Nothing flag skips every dialog. "1" means first run, and any other value is
            ' treated as a lost connection.
            If Not g_strFirstTimeRun Is Nothing Then
                If g_strFirstTimeRun.Equals("1") Then

                    strText = "Server / Database Not Found !!!" & vbCrLf & vbCrLf & "Please select one of the following options: "
                    frm = New frmDatabaseConnectionLost(strText, True)
                    intResult = frm.ShowDialog()
                    ' Disposed once closed: at the end of the process the message boxes it owned would lay
                    ' it out again when their finalizers run.
                    frm.Dispose()

                    ' The dialog's buttons map as follows: Yes configures an existing connection,
                    ' OK creates a new database, and anything else, such as closing the window,
                    ' counts as an abort.
                    If intResult = Windows.Forms.DialogResult.Yes Then
                        frm = New frmDatabaseConnection(gStrSoftwareVersion)
                        intResult = frm.ShowDialog()
                        frm.Dispose()
                        If intResult = Windows.Forms.DialogResult.No Then
                            If Not blnViewOnly Then
                                MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' Kill ends the process at once, so nothing after this line or in
                                ' any caller runs.
                                Process.GetCurrentProcess.Kill()
                            End If
                        ElseIf intResult = Windows.Forms.DialogResult.Yes Then
                            MessageBox.Show("Connection string saved. You must restart program to activate new setting", "Save Connection String", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' Application.Run blocks here until the restart screen closes. The
                            ' Exit Sub then skips everything else.
                            Application.Run(New frmRestartScreen)
                            Exit Sub
                        End If
                    ElseIf intResult = Windows.Forms.DialogResult.OK Then
                        Dim ErrorMessage As String = ""
                        Dim ConnectionString As String = ""
                        ' ToLower makes the match case-insensitive, so "Single" and "SINGLE" take
                        ' this path. Any other value goes to the enterprise dialog.
                        If gStrSoftwareVersion.ToLower.Equals("single") Then
                            ' The database is created first because CreateTablesForSingle connects
                            ' with Initial Catalog set to that database. If creation fails, no
                            ' tables step runs and ErrorMessage holds the first failure.
                            If CreateDatabaseForSingle(ErrorMessage) Then
                                If CreateTablesForSingle(ErrorMessage, ConnectionString) Then
                                    ' The global and the config file are updated together, so this
                                    ' run and the next start both see the new connection and a
                                    ' cleared first-run flag.
                                    g_strConnectionString = ConnectionString
                                    clsAppConfigSettings.WriteSetting("ConnectionString", g_strConnectionString)
                                    g_strFirstTimeRun = "0"
                                    clsAppConfigSettings.WriteSetting("FirstRun", "0")
                                    MsgBox("Database and Tables Created. You need to exit and restart application to apply new settings !", MsgBoxStyle.Information, "Create New Database")
                                    Application.Run(New frmRestartScreen)
                                Else
                                    MsgBox("Failed to create Tables !" & vbCrLf & ErrorMessage, MsgBoxStyle.Exclamation, "Create New Database")
                                End If
                            Else
                                MsgBox("Failed to create Database !" & vbCrLf & ErrorMessage, MsgBoxStyle.Exclamation, "Create New Database")
                            End If
                        Else
                            frm = New frmDatabaseEnterprise()
                            intResult = frm.ShowDialog()

                            ' Only FirstRun is written here; any other cancelled result simply
                            ' falls out of the Sub and leaves the flag at "1".
                            If intResult = DialogResult.Yes Then
                                g_strFirstTimeRun = "0"
                                clsAppConfigSettings.WriteSetting("FirstRun", "0")
                                MsgBox("Database and Tables Created. You need to exit and restart application to apply new settings !", MsgBoxStyle.Information, "Create New Database")
                                Application.Run(New frmRestartScreen)
                            End If
                        End If

                    Else
                        If Not blnViewOnly Then
                            MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Process.GetCurrentProcess.Kill()
                        End If
                        Exit Sub
                    End If

                Else
                    ' View-only callers get the shorter question without the
                    ' network-troubleshooting text.
                    If Not blnViewOnly Then
                        strText = "System can not connect to Database Server. Please check your connection. Check your cables. Make sure you are connected to the network. Do you want to re-configure Database Settings now?"
                    Else
                        strText = "Do you want to re-configure Database Settings now?"
                    End If
                    frm = New frmDatabaseConnectionLost(strText, False)
                    intResult = frm.ShowDialog()
                    If intResult = Windows.Forms.DialogResult.Yes Then
                        frm = New frmDatabaseConnection(gStrSoftwareVersion)
                        intResult = frm.ShowDialog()
                        If intResult = Windows.Forms.DialogResult.Yes Then
                            MessageBox.Show("Database Settings has been changed. You must restart program to apply", "Database Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Dim frmRestartScreen As New frmRestartScreen
                            ' This path shows the restart screen modally instead of through
                            ' Application.Run.
                            frmRestartScreen.ShowDialog()
                            Exit Sub
                        Else
                            If Not blnViewOnly Then
                                MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Process.GetCurrentProcess.Kill()
                            End If
                            Exit Sub
                        End If
                    Else
                        If Not blnViewOnly Then
                            MessageBox.Show("User aborted operation! Exiting Program!", "Connecting To Database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Process.GetCurrentProcess.Kill()
                        End If
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception anywhere above, including from a dialog constructor, is only shown, and
            ' CheckFirstTimeRun then returns normally.
            MessageBox.Show("First Time Run Check: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The result starts as True through the function-name variable, and only the empty-script
    ''' Return or the Catch turns it False. If GetFileContents fails, it returns "", so the result
    ''' is False and ErrorMessage stays unchanged.
    ''' </summary>
    Public Function CreateDatabaseForSingle(ByRef ErrorMessage As String) As Boolean
        CreateDatabaseForSingle = True
        Dim strContents As String = ""
        ' This connects to master because the target database does not exist yet. The server is an
        ' instance on the local machine, signed in with the sa login.
        Dim strConnection As String = "Data Source=" & Environment.MachineName & "\CYROFEN;Initial Catalog=master;Persist Security Info=True;User ID=sa;Password=" & g_strSAPassword
        Try
            strContents = GetFileContents(gStrCreateDBFilePath)
            If strContents.Length > 0 Then
                ' Replacing "GO" with line breaks lets the whole script go to the server in one
                ' ExecuteNonQuery call, since GO is not T-SQL and the server would reject it.
                strContents = strContents.Replace("GO", vbCrLf)
                ' The script's preset data and log file paths become the configured paths, so the
                ' new database files are created where the settings point.
                strContents = strContents.Replace(g_strPresetDBFilePath, gStrDBFilePath)
                strContents = strContents.Replace(g_strPresetDBLogPath, gStrDBLogPath)
                SQLHelper.ExecuteNonQuery(strConnection, CommandType.Text, strContents)
            Else
                Return False
            End If
        Catch ex As Exception
            CreateDatabaseForSingle = False
            ErrorMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' This does the same work as CreateDatabaseForSingle, but the server and credentials are given
    ''' by the caller instead of the local instance.
    ''' </summary>
    Public Function CreateDatabaseForEnterprise(ByRef ErrorMessage As String, strServer As String, strDBName As String, strUser As String, strPass As String) As Boolean
        CreateDatabaseForEnterprise = True
        Dim builder As New SqlConnectionStringBuilder()
        ' If() turns Nothing into "" because SqlConnectionStringBuilder throws when a property is
        ' set to Nothing. The builder also quotes values, so a password containing ";" stays one
        ' value.
        builder.DataSource = If(strServer, "")
        builder.InitialCatalog = "master"
        builder.PersistSecurityInfo = True
        builder.UserID = If(strUser, "")
        builder.Password = If(strPass, "")
        Dim strConnection As String = builder.ConnectionString
        Dim strContents As String = ""
        Try
            strContents = GetFileContents(gStrCreateDBFilePath)
            If strContents.Length > 0 Then
                strContents = strContents.Replace("GO", vbCrLf)
                strContents = strContents.Replace(g_strPresetDBFilePath, gStrDBFilePath)
                strContents = strContents.Replace(g_strPresetDBLogPath, gStrDBLogPath)
                SQLHelper.ExecuteNonQuery(strConnection, CommandType.Text, strContents)
            Else
                Return False
            End If
        Catch ex As Exception
            CreateDatabaseForEnterprise = False
            ErrorMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' No path replacement is needed here: the tables script runs inside the database named by
    ''' gStrDatabaseName, which CreateDatabaseForSingle must already have created.
    ''' </summary>
    Public Function CreateTablesForSingle(ByRef ErrorMessage As String, ByRef ConnectionString As String) As Boolean
        CreateTablesForSingle = True
        Dim strContents As String = ""
        Dim strConnection As String = "Data Source=" & Environment.MachineName & "\CYROFEN;Initial Catalog=" & gStrDatabaseName & ";Persist Security Info=True;User ID=sa;Password=" & g_strSAPassword
        Try
            strContents = GetFileContents(gStrCreateTableFilePath)
            If strContents.Length > 0 Then
                strContents = strContents.Replace("GO", vbCrLf)
                SQLHelper.ExecuteNonQuery(strConnection, CommandType.Text, strContents)
                ' ConnectionString is set only after the script succeeds, so on failure the
                ' caller's variable keeps its old value. The caller saves this string as the
                ' program's connection.
                ConnectionString = strConnection
            Else
                Return False
            End If
        Catch ex As Exception
            CreateTablesForSingle = False
            ErrorMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' This is the enterprise counterpart of CreateTablesForSingle. The caller-supplied catalog
    ''' must already exist on that server.
    ''' </summary>
    Public Function CreateTablesForEnterprise(ByRef ErrorMessage As String, ByRef ConnectionString As String, strServer As String, strDBName As String, strUser As String, strPass As String) As Boolean
        CreateTablesForEnterprise = True
        Dim strContents As String = ""
        Dim builder As New SqlConnectionStringBuilder()
        builder.DataSource = If(strServer, "")
        builder.InitialCatalog = If(strDBName, "")
        builder.PersistSecurityInfo = True
        builder.UserID = If(strUser, "")
        builder.Password = If(strPass, "")
        Dim strConnection As String = builder.ConnectionString
        Try
            strContents = GetFileContents(gStrCreateTableFilePath)
            If strContents.Length > 0 Then
                strContents = strContents.Replace("GO", vbCrLf)
                SQLHelper.ExecuteNonQuery(strConnection, CommandType.Text, strContents)
                ConnectionString = strConnection
            Else
                Return False
            End If
        Catch ex As Exception
            CreateTablesForEnterprise = False
            ErrorMessage = ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Failures never reach the caller: a missing or unreadable file shows a message and returns
    ''' "", which the Create functions treat as failure.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String) As String
        Dim strContents As String
        Dim objReader As StreamReader
        strContents = ""
        Try
            ' StreamReader detects the encoding from a byte-order mark and defaults to UTF-8.
            objReader = New StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch ex As Exception
            MessageBox.Show("mdlStartUpCheckFirstTimeRun (GetFileContents) - " & ex.Message)
        End Try
        Return strContents
    End Function

End Module
