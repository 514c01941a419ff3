''' <summary>
''' The service started and stopped by mono-service, on settings saved by the settings program.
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
        Dim Pid = File.ReadAllText(Lock).Trim()
        Process.Start("kill", Pid).WaitForExit()
        Assert.True(Eventually(Function() LogText().Split({"Stopping HealthMonitor"}, StringSplitOptions.None).Length > Before))
        Assert.True(Eventually(Function() Not Directory.Exists("/proc/" & Pid)), "The stopped service's process is still running")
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
            ' An SMS opens, sends on and closes the port in about ten seconds: a longer period keeps one
            ' check's SMS from finding the port held by the last one's.
            Global.Interface.Parameters.DiskCheckTime = 15
            Global.Interface.Parameters.ServiceCheckEnabled = False
            Global.Interface.Parameters.NotificationSMSEnabled = True
            Global.Interface.Parameters.NotificationSMSComPort = "COM2"
            Global.Interface.Parameters.NotificationSMSReceiver = "+4912345"
            Assert.True(Global.Interface.Parameters.writeParameters())

            StartService()
            Try
                ' Two checks in a row both reach the modem, and the running service leaves the port free.
                Assert.True(Eventually(Function() File.Exists(Sent) AndAlso File.ReadAllLines(Sent).Length >= 2, 60))
                Dim Port = GsmLink.Comm.CommDriverFactory.GetCommDriver("COM2")
                Assert.True(Eventually(Function()
                                           Try
                                               Port.Start()
                                               Return True
                                           Catch ex As ApplicationException
                                               Return False
                                           End Try
                                       End Function))
                Port.Stop()
            Finally
                StopService()
            End Try
            For Each Line In File.ReadAllLines(Sent).Take(2)
                Dim Message As New GsmLink.SmsMessage(Line)
                Assert.Equal("+4912345", Message.PhoneNumber)
                Assert.Equal("Error", Message.Text)
            Next
        Finally
            Modem.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ServiceLogsEveryCheckToSqlServerAndRunsOnWithoutIt()
        Dim Database = SqlStandIn.NewDatabase()
        Dim Watched = Path.Combine(Folder, "watched")
        Directory.CreateDirectory(Watched)
        Dim Script = Path.Combine(Folder, "backup.sh")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "echo Backup OK" & vbLf)
        Process.Start("chmod", "+x " & Script).WaitForExit()
        SaveFailingDiskCheck()
        Global.Interface.Parameters.EventCheckEnabled = True
        Global.Interface.Parameters.CPUCheckEnabled = True
        Global.Interface.Parameters.CPUCheckTime = 1
        Global.Interface.Parameters.MemoryCheckEnabled = True
        Global.Interface.Parameters.MemoryCheckTime = 1
        Global.Interface.Parameters.FileCheckEnabled = True
        Global.Interface.Parameters.FoldersArray = {Watched}
        Global.Interface.Parameters.FilePatternsArray = {"*.log"}
        Global.Interface.Parameters.FileCheckFileName = True
        Global.Interface.Parameters.FileCheckLastWrite = True
        Global.Interface.Parameters.CustomCheck1Enabled = True
        Global.Interface.Parameters.CustomCheck1FileName = Script
        Global.Interface.Parameters.CustomCheck1Alias = "Backup"
        Global.Interface.Parameters.CustomCheck1Time = 1
        Global.Interface.Parameters.MSSQLEnabled = True
        Global.Interface.Parameters.MSSQLServerName = SqlStandIn.Setting("HM_SQL_SERVER")
        Global.Interface.Parameters.MSSQLDBName = Database
        Global.Interface.Parameters.MSSQLLogin = SqlStandIn.Setting("HM_SQL_LOGIN")
        Global.Interface.Parameters.MSSQLPassword = SqlStandIn.Setting("HM_SQL_PASSWORD")
        Assert.True(Global.Interface.Parameters.writeParameters())
        If Not Diagnostics.EventLog.SourceExists("HMApp") Then Diagnostics.EventLog.CreateEventSource("HMApp", "Application")
        Dim Rows = Function(Table As String) SqlStandIn.Query("SELECT count(*) FROM [" & Database & "].[dbo].[" & Table & "]").Single()(0)
        Dim Tables = {"CheckDisk", "CheckService", "CheckCPU", "CheckMemory", "CheckEvent", "CheckFileSystem", "CheckCustom"}

        StartService()
        Try
            Thread.Sleep(3000) ' the event and file checks start watching
            Diagnostics.EventLog.WriteEntry("HMApp", "disk failure", EventLogEntryType.Error, 3)
            File.WriteAllText(Path.Combine(Watched, "app.log"), "x")
            Eventually(Function() Tables.All(Function(Table) Rows(Table) > 0), 30)
        Finally
            StopService()
        End Try
        For Each Table In Tables
            Assert.True(Rows(Table) > 0, "No row in " & Table)
        Next

        ' SQL Server out of reach: the service starts all the same, with SQL logging off.
        Using Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\Logging\MSSQL", True)
            Key.SetValue("ServerName", "127.0.0.1,1")
        End Using
        File.Delete(Notified)
        StartService()
        Try
            Assert.True(Eventually(Function() EventLogged(Function(Message) Message.StartsWith("Failed to connect to SQL server")), 30))
            WaitFor("Check Disk Notification at")
        Finally
            StopService()
        End Try
    End Sub

End Class
