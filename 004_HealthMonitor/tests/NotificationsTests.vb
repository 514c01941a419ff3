''' <summary>
''' The notification engine, the event check and the service's start and stop.
''' </summary>
Public Class NotificationsTests
    Inherits ServiceFixture

    Private Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/bin"))

    Private Function Engine(Result As String, PreviousStatus As Boolean, LastNotification As Date) As Boolean
        Dim Before = Notifications().Length
        ProcessNotificationEngine(Result, "Check Disk", PreviousStatus, LastNotification)
        Return Notifications().Length > Before
    End Function

    <Fact>
    Public Sub RulesDecideWhenAResultIsNotified()
        Parameters.NotificationRule = "1"
        Assert.True(Engine("Disk full", True, Now))
        Assert.True(Engine("Disk full", False, Now))
        Assert.False(Engine("OK", False, Now))

        Parameters.NotificationRule = "2"
        Assert.True(Engine("Disk full", True, Now))
        Assert.False(Engine("Disk full", False, Now))
        Assert.True(Engine("OK", False, Now))
        Assert.False(Engine("OK", True, Now))

        Parameters.NotificationRule = "3"
        Parameters.NotificationTimeOut = "2 Hour"
        Assert.True(Engine("Disk full", True, Now))
        Assert.False(Engine("Disk full", False, Now.AddMinutes(-119)))
        Assert.True(Engine("Disk full", False, Now.AddHours(-2)))
        Assert.True(Engine("OK", False, Now))
    End Sub

    <Fact>
    Public Sub EveryEnabledChannelDeliversAndAFailedOneFallsBackToTheEventLog()
        Dim NetSend = Path.Combine(Folder, "netsend.log")
        Dim ScriptOut = Path.Combine(Folder, "script.out")
        Dim Script = Path.Combine(Folder, "notify.sh")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "echo ""$1"" >> " & ScriptOut & vbLf)
        Process.Start("chmod", "+x " & Script).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("NET_SEND_LOG", NetSend)
        Parameters.NotificationNETSENDEnabled = True
        Parameters.NotificationNETSENDReceiver = "ADMIN-PC"
        Parameters.NotificationScriptEnabled = True
        Parameters.NotificationScriptPath = Script
        Parameters.NotificationScriptArguments = "%S %M"
        Parameters.NotificationMailEnabled = True
        Parameters.NotificationSMTP = "127.0.0.1"
        Parameters.NotificationSender = "monitor@example.org"
        Parameters.NotificationSenderName = "HealthMonitor"
        Parameters.NotificationReceiver = "admin@example.org"
        Parameters.NotificationSMTPAuthenticated = False

        Using Smtp As New Process()
            Smtp.StartInfo = New ProcessStartInfo("/usr/bin/python3", "-u -m aiosmtpd -n -l 127.0.0.1:25") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Dim Received As New Text.StringBuilder
            AddHandler Smtp.OutputDataReceived, Sub(s, e)
                                                     SyncLock Received
                                                         Received.AppendLine(e.Data)
                                                     End SyncLock
                                                 End Sub
            Smtp.Start()
            Smtp.BeginOutputReadLine()
            Try
                Thread.Sleep(1500)
                SendNotification("Check Disk", "Disk C: full", "High")
                Assert.True(Eventually(Function() Received.ToString().Contains("Disk C: full")))
                Assert.Contains("Subject: HealthMonitor - Check Disk on " & Environment.MachineName, Received.ToString())
                Assert.Contains("From: ""HealthMonitor"" <monitor@example.org>", Received.ToString())
            Finally
                If Not Smtp.HasExited Then Smtp.Kill()
            End Try
        End Using
        WaitFor("Disk C: full")
        Assert.True(Eventually(Function() File.Exists(NetSend) AndAlso File.Exists(ScriptOut)))
        Assert.Equal("ADMIN-PC Check Disk: Error" & vbLf, File.ReadAllText(NetSend))
        Assert.True(Eventually(Function() File.ReadAllText(ScriptOut) = "Check Disk Error" & vbLf))

        ' No SMTP server now: the mail fails, is logged and lands in the event log instead.
        Parameters.NotificationNETSENDEnabled = False
        Parameters.NotificationScriptEnabled = False
        SendNotification("Check CPU", "CPU busy", "High")
        Assert.True(Eventually(Function() EventLogged(Function(Message) Message.StartsWith("Failed to send mail"))))
        Assert.Contains("Failed to send mail", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt")))
    End Sub

    <Fact>
    Public Sub EventCheckNotifiesNewEntriesThatTheFiltersLetThrough()
        Parameters.EventFilterLogic = "Exclusion"
        Dim Filters(,) As String = {{"HMNoise", "4000", "quiet"}, {"SO", "ID", "ME"}}
        Dim Watcher As New Thread(Sub() checkEvent(Filters, 3)) With {.IsBackground = True}
        If Not Diagnostics.EventLog.SourceExists("HMApp") Then Diagnostics.EventLog.CreateEventSource("HMApp", "Application")
        If Not Diagnostics.EventLog.SourceExists("HMNoise") Then Diagnostics.EventLog.CreateEventSource("HMNoise", "Application")
        Watcher.Start()
        Thread.Sleep(1000)

        Diagnostics.EventLog.WriteEntry("HMNoise", "noise one", EventLogEntryType.Error, 1)
        Diagnostics.EventLog.WriteEntry("HMApp", "noise two", EventLogEntryType.Error, 4000)
        Diagnostics.EventLog.WriteEntry("HMApp", "a QUIET noise", EventLogEntryType.Error, 2)
        Diagnostics.EventLog.WriteEntry("HMApp", "disk failure", EventLogEntryType.Error, 3)
        WaitFor("Message:         disk failure")
        Assert.Contains("Source:          HMApp", Notifications())
        Assert.DoesNotContain("noise", Notifications())

        Parameters.EventFilterLogic = "Inclusion"
        Filters = {{"Warning"}, {"TY"}}
        Watcher = New Thread(Sub() checkEvent(Filters, 1)) With {.IsBackground = True}
        Watcher.Start()
        Thread.Sleep(1000)
        Diagnostics.EventLog.WriteEntry("HMApp", "info noise", EventLogEntryType.Information, 5)
        Diagnostics.EventLog.WriteEntry("HMApp", "low memory", EventLogEntryType.Warning, 6)
        WaitFor("Message:         low memory")
        Assert.DoesNotContain("noise", Notifications())
    End Sub

    <Fact>
    Public Sub StartReadsAnEmptyServiceListAndStopEndsTheEventCheckAndTheTimers()
        ' No service in the list: the key is there without values, and the settings still load.
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\HealthMonitor", False)
        Global.Interface.Parameters.loadDefaultParameters()
        Global.Interface.Parameters.NumOfService = -1
        Assert.True(Global.Interface.Parameters.writeParameters())
        Registry.LocalMachine.CreateSubKey("SOFTWARE\HealthMonitor\CheckService\ServiceList").Close()
        Assert.True(Parameters.readParameters())
        Assert.Equal(-1, Parameters.NumOfService)

        Parameters.EventCheckEnabled = True
        Parameters.MSSQLEnabled = False
        Dim OnStop = GetType(HealthMonitor).GetMethod("OnStop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The event check never started: the timers are stopped all the same.
        Using Service As New HealthMonitor
            Service.CheckCPUTimer.Enabled = True
            OnStop.Invoke(Service, Nothing)
            Assert.False(Service.CheckCPUTimer.Enabled)
        End Using
        ' The event check waiting for entries: it ends.
        Using Service As New HealthMonitor
            Dim EventThread = CType(GetType(HealthMonitor).GetField("CheckEventThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Service), Thread)
            EventThread.Start()
            Thread.Sleep(1000)
            OnStop.Invoke(Service, Nothing)
            Assert.True(EventThread.Join(5000))
        End Using
    End Sub

End Class
