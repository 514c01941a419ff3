<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: settings for the service's modules, a notification log file as the channel to
''' watch, and the machine's event log in a folder of its own.
''' </summary>
Public MustInherit Class ServiceFixture
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "hm-test-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Notified As String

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
        Directory.Delete(Folder, True)
    End Sub

    ' What the log file channel has written so far.
    Protected Function Notifications() As String
        Return If(File.Exists(Notified), File.ReadAllText(Notified), "")
    End Function

    ' Waits up to ten seconds for the log file channel to have written the text.
    Protected Sub WaitFor(Text As String)
        Assert.True(Eventually(Function() Notifications().Contains(Text)), "Not notified: " & Text & vbLf & Notifications())
    End Sub

    ' Waits up to ten seconds for the condition.
    Protected Shared Function Eventually(Condition As Func(Of Boolean)) As Boolean
        Dim Until = Date.Now.AddSeconds(10)
        While Not Condition() AndAlso Date.Now < Until
            Thread.Sleep(100)
        End While
        Return Condition()
    End Function

End Class
