''' <summary>
''' Checks that a polling time entered through the window's setup menu is written to the app
''' settings and read back by LoadSettings, and that non-numeric input leaves the setting unchanged.
''' It also checks that Logging appends a prefixed line to the day's log file.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SetupMenuWritesSettingsThatStartReadsBack()
        ' Saved here and written back in Finally, so a failed assertion still leaves the setting
        ' as it was.
        Dim strBefore As String = clsAppConfigSettings.ReadSetting("PollingTime")
        Try
            ' The window and its dialogs are made on the tests' window thread. Each answerer is
            ' disposed before the next click.
            DialogAnswerer.OnUiThread(Sub()
                                           Using frm As New frmKnockingBoxAuto_Adam
                                               Using answer As New DialogAnswerer("Polling Time", "OK", "250")
                                                   frm.PollingToolStripMenuItem.PerformClick()
                                               End Using
                                               LoadSettings()
                                               Assert.Equal("250", g_strPollingTime)

                                               ' Non-numeric input leaves the setting as it was.
                                               Using answer As New DialogAnswerer("Polling Time", "OK", "fast")
                                                   frm.PollingToolStripMenuItem.PerformClick()
                                               End Using
                                               Assert.Equal("250", clsAppConfigSettings.ReadSetting("PollingTime"))
                                           End Using
                                       End Sub)
        Finally
            clsAppConfigSettings.WriteSetting("PollingTime", strBefore)
        End Try
    End Sub

    <Fact>
    Public Sub LoggingAppendsToTodaysLogFile()
        ' The log is under the personal folder, named with day, month and two-digit year. The GUID
        ' makes the message unique to this call.
        Dim strLog As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Inventory Logs\Log_" & Format(Today(), "dd-MM-yy") & ".txt"
        Dim strMessage As String = "test message " & Guid.NewGuid.ToString
        Logging(strMessage)
        Assert.Contains("Knocking Box, " & strMessage, File.ReadAllText(strLog))
    End Sub

End Class
