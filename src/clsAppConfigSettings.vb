Imports System.Configuration

''' <summary>
''' Reads and writes the appSettings of the program's own .exe.config. A write is saved to disk at once.
''' </summary>
Public Class clsAppConfigSettings

    Private Shared Function OpenConfig() As Configuration
        Return ConfigurationManager.OpenExeConfiguration(Reflection.Assembly.GetExecutingAssembly.Location)
    End Function

    ''' <summary>
    ''' Returns Nothing for a key that the settings do not hold.
    ''' </summary>
    Public Shared Function ReadSetting(ByVal strKey As String) As String
        Dim setting As KeyValueConfigurationElement = OpenConfig().AppSettings.Settings(strKey)
        If setting Is Nothing Then Return Nothing
        Return setting.Value
    End Function

    Public Shared Sub WriteSetting(ByVal strKey As String, ByVal strValue As String)
        Dim config As Configuration = OpenConfig()
        If config.AppSettings.Settings(strKey) Is Nothing Then
            config.AppSettings.Settings.Add(strKey, strValue)
        Else
            config.AppSettings.Settings(strKey).Value = strValue
        End If
        config.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("appSettings")
    End Sub

End Class
