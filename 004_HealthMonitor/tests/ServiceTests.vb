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

    ' Default settings with only the disk check on, failing every second, notified by rule 1.
    Private Sub SaveFailingDiskCheck()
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
    End Sub

    <Fact>
    Public Sub ServiceStartsItsEnabledChecksAndStops()
        SaveFailingDiskCheck()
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
            Assert.True(Eventually(Function() EventLogged(Function(Message) Message = "Error reading parameters, system is not checked")))
            Thread.Sleep(2000)
            Assert.Equal("", Notifications())
        Finally
            StopService()
        End Try
    End Sub

    <Fact>
    Public Sub ServiceSendsErrorBySmsWhenACheckFails()
        Dim Script = Path.GetFullPath(Path.Combine(Here, "../../../../../stubs/gsm-modem/gsm_modem.py"))
        Dim Link = Path.Combine(Folder, "modem")
        Dim Sent = Path.Combine(Folder, "sent.txt")
        Dim Modem = Process.Start(New ProcessStartInfo("/usr/bin/python3", Script & " --link " & Link & " --sent " & Sent & " --inbox " & Path.Combine(Folder, "inbox")) With {.UseShellExecute = False})
        Try
            Assert.True(Eventually(Function() File.Exists(Link)))
            Environment.SetEnvironmentVariable("GSMLINK_COM2", Link)
            SaveFailingDiskCheck()
            ' Opening the modem takes seconds: a longer period keeps one check's SMS from overlapping the next's.
            Global.Interface.Parameters.DiskCheckTime = 8
            Global.Interface.Parameters.ServiceCheckEnabled = False
            Global.Interface.Parameters.NotificationSMSEnabled = True
            Global.Interface.Parameters.NotificationSMSComPort = "COM2"
            Global.Interface.Parameters.NotificationSMSReceiver = "+4912345"
            Assert.True(Global.Interface.Parameters.writeParameters())

            StartService()
            Try
                Assert.True(Eventually(Function() File.Exists(Sent), 40))
            Finally
                StopService()
            End Try
            Dim Message As New GsmLink.SmsMessage(File.ReadAllLines(Sent)(0))
            Assert.Equal("+4912345", Message.PhoneNumber)
            Assert.Equal("Error", Message.Text)
        Finally
            Modem.Kill()
        End Try
    End Sub

End Class
