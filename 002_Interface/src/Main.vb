''' <summary>
''' Start of the settings program: reads the settings (or loads the defaults and opens the
''' settings window at once) and stays iconified in the tray, whose menu opens the windows.
''' </summary>
Module Main

    Public SettingsForm As SettingsFrm
    Public ImportExportForm As ImportExport
    Public myController As New ServiceProcess.ServiceController("HealthMonitor")
    Private TrayIcon As NotifyIcon

    Public Sub Main()
        If Not Parameters.readParameters() Then Parameters.loadDefaultParameters()

        TrayIcon = New NotifyIcon
        TrayIcon.Icon = CType(New Resources.ResourceManager(GetType(SettingsFrm)).GetObject("$this.Icon"), Icon)
        TrayIcon.Text = "HealthMonitor"
        TrayIcon.ContextMenu = New ContextMenu(New MenuItem() { _
            New MenuItem("Settings", AddressOf ShowSettings), _
            New MenuItem("Import/Export", AddressOf ShowImportExport), _
            New MenuItem("-"), _
            New MenuItem("Exit", AddressOf ExitProgram)})
        TrayIcon.Visible = True

        If Parameters.LoadedDefaultParameters Then ShowSettings(Nothing, Nothing)
        Application.Run()
    End Sub

    Public Sub ShowSettings(ByVal sender As Object, ByVal e As EventArgs)
        If SettingsForm Is Nothing OrElse SettingsForm.IsDisposed Then SettingsForm = New SettingsFrm
        SettingsForm.Show()
        SettingsForm.Activate()
    End Sub

    Public Sub ShowImportExport(ByVal sender As Object, ByVal e As EventArgs)
        If ImportExportForm Is Nothing OrElse ImportExportForm.IsDisposed Then ImportExportForm = New ImportExport
        ImportExportForm.Show()
        ImportExportForm.Activate()
    End Sub

    Private Sub ExitProgram(ByVal sender As Object, ByVal e As EventArgs)
        TrayIcon.Visible = False
        Application.Exit()
    End Sub

    Function TextFileLogging(ByVal MessageString) ' Used for critical errors logging
        'Insert in text file beside the program
        Try
            IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt"), MessageString & vbCrLf)
        Catch ex As Exception
            EventLog.WriteEntry("HealthMonitor", ex.Message & vbCrLf & "-----------------" & vbCrLf & ex.ToString, EventLogEntryType.Error, 1111)
        End Try
    End Function

End Module
