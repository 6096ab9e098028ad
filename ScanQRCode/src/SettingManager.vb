Imports System.Configuration

''' <summary>
''' The exe's appSettings, written the way ReadQRCode's Config does it. A value is read from the
''' configuration opened anew: Mono's RefreshSection does nothing, so ConfigurationManager.AppSettings
''' would not show a value saved after its first read until the program starts again.
''' </summary>
Public Class SettingManager
    ''' <summary>
    ''' Nothing when the key is absent.
    ''' </summary>
    Public Shared Function ReadSetting(ByVal key As String) As String
        Dim setting As KeyValueConfigurationElement = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings(key)
        If setting Is Nothing Then Return Nothing
        Return setting.Value
    End Function

    Public Shared Sub SaveAppSettings(ByVal key As String, ByVal value As String)
        Dim config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        ' AppSettings has no upsert, so the key is added when absent.
        If Not config.AppSettings.Settings.AllKeys.Contains(key) Then
            config.AppSettings.Settings.Add(key, value)
        End If
        config.AppSettings.Settings(key).Value = value
        config.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name)
    End Sub
End Class
