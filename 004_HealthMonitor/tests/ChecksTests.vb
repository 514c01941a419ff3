''' <summary>
''' The service's checks, through its own modules and timers.
''' </summary>
Public Class ChecksTests
    Inherits ServiceFixture

    Private Shared Function Status(Check As String) As Object
        Using Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\" & Check)
            Return Key.GetValue("CheckStatus")
        End Using
    End Function

    <Fact>
    Public Sub DiskCheckRunsOnItsTimerAndReportsAFailedThreshold()
        Assert.Equal("OK", checkDisk("Percentage", 0))
        Assert.Equal("OK", checkDisk("Value", 1))
        Assert.Contains("Check Disk Notification at", checkDisk("Value", Long.MaxValue \ 2))

        Parameters.DiskCheckType = "Percentage"
        Parameters.DiskThreshold = 100
        Parameters.DiskCheckStatus = True
        Using Service As New HealthMonitor
            Service.CheckDiskTimer.Interval = 200
            Service.CheckDiskTimer.Enabled = True
            WaitFor("Percentage Used = ")
            Service.CheckDiskTimer.Enabled = False
        End Using
        Assert.Contains("Drive /", Notifications())
        Assert.Equal("False", Status("CheckDisk"))
    End Sub

    <Fact>
    Public Sub ServiceCheckReportsRegisteredServicesThatAreNotRunning()
        Using Key = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Services\HMRunning")
            Key.SetValue("DisplayName", "HM Running")
            Key.SetValue("ImagePath", "/bin/sleep 30")
        End Using
        Using Key = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Services\HMStopped")
            Key.SetValue("DisplayName", "HM O'Stopped")
            Key.SetValue("ImagePath", """/opt/hm/hm-stopped.exe"" -k")
        End Using
        Using Sleeper = Process.Start("/bin/sleep", "30")
            Try
                Assert.Equal("OK", checkService(" DisplayName ='HM Running'"))
                Dim Result = checkService(" DisplayName ='HM Running' OR DisplayName='HM O\'Stopped'")
                Assert.Contains("Service Name: " & vbTab & "HM O'Stopped" & vbCrLf & "   Status: " & vbTab & "Stopped", Result)
                Assert.DoesNotContain("HM Running", Result)
            Finally
                Sleeper.Kill()
                Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Services\HMRunning")
                Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Services\HMStopped")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CpuCheckSamplesAgainBeforeReportingAccordingToItsType()
        Parameters.CPUCheckType = "Simple"
        Assert.Equal("OK", checkCPU("Simple", 100))

        Parameters.CPUCheckType = "Medium"
        Dim Started = Date.Now
        Dim Result = checkCPU("Medium", -1)
        Assert.True((Date.Now - Started).TotalSeconds >= 5)
        Assert.Contains("Check CPU Error at", Result)
        Assert.Contains("Load Percentage: ", Result)
    End Sub

    <Fact>
    Public Sub MemoryCheckComparesPercentOrMegabytesFree()
        Assert.Equal("OK", checkMemory("Percentage", 0))
        Assert.Equal("OK", checkMemory("Value", 1))
        Dim Result = checkMemory("Value", Integer.MaxValue)
        Assert.Contains("Check Memory Notification at", Result)
        Assert.Contains("Total Memory = ", Result)
    End Sub

    <Fact>
    Public Sub CustomCheckPassesOnOkOutputAndReportsAnyOther()
        Parameters.CustomCheck1Alias = "Backup"
        Assert.Equal("OK", checkCustom1("/bin/echo", "Backup OK"))
        Dim Result = checkCustom1("/bin/echo", "disk missing")
        Assert.StartsWith("Check Backup Error at", Result)
        Assert.Contains("Output = disk missing", Result)

        ' A program that never ends is a failed check after 30 seconds.
        Dim Script = Path.Combine(Folder, "hangs.sh")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "exec sleep 600" & vbLf)
        Process.Start("chmod", "+x " & Script).WaitForExit()
        Dim Started = Date.Now
        Assert.StartsWith("Check Backup Error at", checkCustom1(Script, ""))
        Assert.True((Date.Now - Started).TotalSeconds < 40)
    End Sub

    <Fact>
    Public Sub FileCheckNotifiesChangesToMatchingFilesOnly()
        Dim Watched = Path.Combine(Folder, "watched")
        Directory.CreateDirectory(Watched)
        Parameters.FoldersArray = {Watched}
        Parameters.FilePatternsArray = {"*.log"}
        Parameters.FileCheckFileName = True
        Parameters.FileCheckLastWrite = True
        Parameters.FileCheckSize = True
        Parameters.FileCheckIncludeSubdirectories = False
        InitCheckFile()
        Thread.Sleep(1000) ' Mono's watchers start watching in the background.
        Try
            File.WriteAllText(Path.Combine(Watched, "notes.txt"), "x")
            File.WriteAllText(Path.Combine(Watched, "app.log"), "x")
            ' Mono's watcher may raise only Changed for a file created and written at once.
            WaitFor("File/Folder: " & Path.Combine(Watched, "app.log"))
            File.AppendAllText(Path.Combine(Watched, "app.log"), "more")
            WaitFor("Change Type: Object changed")
            ' Mono's watcher reports a rename as the old name deleted and the new one created.
            File.Move(Path.Combine(Watched, "app.log"), Path.Combine(Watched, "old.log"))
            WaitFor("File/Folder: " & Path.Combine(Watched, "old.log"))
            File.Delete(Path.Combine(Watched, "old.log"))
            Assert.True(Eventually(Function() Notifications().Split({"Object deleted"}, StringSplitOptions.None).Length = 3), Notifications())
            Assert.DoesNotContain("notes.txt", Notifications())
        Finally
            For Each Watcher In FileSystemWatchersArray
                Watcher.Dispose()
            Next
        End Try
    End Sub

End Class
