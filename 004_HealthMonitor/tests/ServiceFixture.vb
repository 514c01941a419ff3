<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: settings for the service's modules, a notification log file as the channel to
''' watch, and the machine's event log in a folder of its own.
''' </summary>
Public MustInherit Class ServiceFixture
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "hm-test-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Notified As String

    ' The service's OnStart writes to its log file before any check runs. Mono's CreateObject loads
    ' and scans every assembly beside the program on each call, and two threads making the first
    ' call at once can crash Mono 6.8; the tests make that first call here, as the service does.
    Shared Sub New()
        CreateObject("Scripting.FileSystemObject")
    End Sub

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(Folder, "eventlog"))
        Notified = Path.Combine(Folder, "notified.log")
        Parameters.HostName = Environment.MachineName
        Parameters.strComputer = "."
        Parameters.MSSQLEnabled = False
        Parameters.NotificationMailEnabled = False
        Parameters.NotificationNETSENDEnabled = False
        Parameters.NotificationSMSEnabled = False
        Parameters.NotificationScriptEnabled = False
        Parameters.NotificationLogFileEnabled = True
        Parameters.NotificationLogFile = Notified
        Parameters.NotificationRule = "1"
        Parameters.NotificationTimeOut = "1 Hour"
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
            ' A child process still writing there; the temporary folder stays.
        End Try
    End Sub

    ' What the log file channel has written so far.
    Protected Function Notifications() As String
        If Not File.Exists(Notified) Then Return ""
        ' The checks' threads may be appending to it meanwhile.
        Using Reader As New StreamReader(New FileStream(Notified, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return Reader.ReadToEnd()
        End Using
    End Function

    ' Whether the Application event log has an entry of HealthMonitor's like this; an entry still
    ' being written counts as not there yet.
    Protected Shared Function EventLogged(Message As Func(Of String, Boolean)) As Boolean
        Try
            Return Diagnostics.EventLog.Exists("Application") AndAlso New Diagnostics.EventLog("Application").Entries.Cast(Of EventLogEntry)().Any(Function(Entry) Entry.Source = "HealthMonitor" AndAlso Message(Entry.Message))
        Catch ex As NullReferenceException
            Return False
        End Try
    End Function

    ' Waits up to ten seconds for the log file channel to have written the text.
    Protected Sub WaitFor(Text As String)
        Assert.True(Eventually(Function() Notifications().Contains(Text)), "Not notified: " & Text & vbLf & Notifications())
    End Sub

    ' Waits up to ten seconds, or as many as given, for the condition.
    Protected Shared Function Eventually(Condition As Func(Of Boolean), Optional Seconds As Integer = 10) As Boolean
        Dim Until = Date.Now.AddSeconds(Seconds)
        While Not Condition() AndAlso Date.Now < Until
            Thread.Sleep(100)
        End While
        Return Condition()
    End Function

End Class
