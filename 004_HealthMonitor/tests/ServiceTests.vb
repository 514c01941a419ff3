''' <summary>
''' S1: the service started and stopped by mono-service, on settings saved by the settings program.
''' </summary>
Public Class ServiceTests
    Inherits ServiceFixture

    Private ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly Lock As String = Path.Combine(Folder, "service.lock")

    Private Function LogText() As String
        Dim LogFile = Path.Combine(Here, "log.txt")
        Return If(File.Exists(LogFile), File.ReadAllText(LogFile), "")
    End Function

    Private Sub StartService()
        Process.Start(New ProcessStartInfo("mono-service", "-l:" & Lock & " -d:" & Here & " HealthMonitor.exe") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Private Sub StopService()
        Dim Before = LogText().Split({"Stopping HealthMonitor"}, StringSplitOptions.None).Length
        Process.Start("kill", File.ReadAllText(Lock).Trim()).WaitForExit()
        Assert.True(Eventually(Function() LogText().Split({"Stopping HealthMonitor"}, StringSplitOptions.None).Length > Before))
    End Sub

    <Fact>
    Public Sub ServiceStartsItsEnabledChecksAndStops()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\HealthMonitor", False)
        ' The service registered, as its installer does.
        Using Key = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Services\HealthMonitor")
            Key.SetValue("ImagePath", "HealthMonitor.exe")
            Key.SetValue("Start", 2)
        End Using
        Global.Interface.Parameters.loadDefaultParameters()
        Global.Interface.Parameters.EventCheckEnabled = False
        Global.Interface.Parameters.ServiceCheckTime = 1
        Global.Interface.Parameters.CPUCheckEnabled = False
        Global.Interface.Parameters.MemoryCheckEnabled = False
        Global.Interface.Parameters.DiskCheckTime = 1
        Global.Interface.Parameters.DiskThreshold = 100
        Global.Interface.Parameters.NotificationRule = "1"
        Global.Interface.Parameters.NotificationLogFileEnabled = True
        Global.Interface.Parameters.NotificationLogFile = Notified
        Assert.True(Global.Interface.Parameters.writeParameters())

        StartService()
        Try
            WaitFor("Check Disk Notification at")
            Assert.Contains("Starting HealthMonitor", LogText())
            Thread.Sleep(1500)
            Assert.DoesNotContain("Check Service Notification", Notifications())
            Using Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckDisk")
                Assert.Equal("False", Key.GetValue("CheckStatus"))
            End Using
        Finally
            StopService()
        End Try

        ' A setting missing: the error event, and no check runs.
        Using Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckDisk", True)
            Key.DeleteValue("DiskThreshold")
        End Using
        File.Delete(Notified)
        StartService()
        Try
            Assert.True(Eventually(Function() Diagnostics.EventLog.Exists("Application") AndAlso New Diagnostics.EventLog("Application").Entries.Cast(Of EventLogEntry)().Any(Function(Entry) Entry.Message = "Error reading parameters, system is not checked")))
            Thread.Sleep(2000)
            Assert.Equal("", Notifications())
        Finally
            StopService()
        End Try
    End Sub

End Class
