Public Class MSSQLLoggingTests

    Private ReadOnly LogFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt")

    <Fact>
    Public Sub TestConnectionWithoutServerOrLoginReportsMissingParameters()
        Dim Logger As New DBLogging.MSSQLLogging
        Logger.Login = "sa"
        Assert.Equal("Missing parameters", Logger.TestConnection())

        Logger.Login = ""
        Logger.SQLServerName = "127.0.0.1,1"
        Assert.Equal("Missing parameters", Logger.TestConnection())
    End Sub

    <Fact>
    Public Sub LogMethodRejectsOverLongValueIntoLogFileWithoutConnecting()
        Dim Logger As New DBLogging.MSSQLLogging
        Logger.SQLServerName = "127.0.0.1,1"
        Logger.Login = "sa"
        Logger.Database = "HealthMonitor"
        If File.Exists(LogFile) Then File.Delete(LogFile)

        Logger.Log_CheckDisk("SERVER", "C:\", "100", "200", 50, "OK")

        Assert.Contains("WMIDeviceID (C:\) parameter is invalid", File.ReadAllText(LogFile))
        Assert.Equal("Closed", Logger.ConnStatus)
        Assert.Equal("", Logger.ErrorLog)
    End Sub

    <Fact>
    Public Sub LogMethodsWriteTheirRowsThroughTheOpenConnections()
        Dim Database = SqlStandIn.NewDatabase()
        Dim Logger = SqlStandIn.Logger(Database)
        If File.Exists(LogFile) Then File.Delete(LogFile)
        Logger.StartConn()
        Assert.Equal("Open", Logger.ConnStatus)

        Logger.Log_CheckCPU("SERVER", 42, "Simple", "OK")
        Logger.Log_CheckDisk("SERVER", "C:", "100", "200", 50, "Error")
        Logger.Log_CheckEvent("SERVER", "Application", 7, "error", "20261215120000.000000-000", "HMApp", "None", 3, "root", "disk failure")
        Logger.Log_CheckMemory("SERVER", "512", 75, "OK")
        Logger.Log_CheckMemory("SERVER", "512", 75, "Far too long")
        Logger.Log_CheckService("SERVER", "HM Test", "Stopped", "Error")
        Logger.Log_CheckFileSystem("SERVER", "Object created", "/tmp/it's.log", "Error")
        Logger.Log_CheckCustom("SERVER", "Backup", "Backup OK", "OK")
        Logger.StopConn()
        Assert.Equal("Closed", Logger.ConnStatus)
        Assert.Equal("", Logger.ErrorLog)

        Dim Rows = Function(Columns As String, Table As String) SqlStandIn.Query("SELECT " & Columns & " FROM [" & Database & "].[dbo].[" & Table & "]")
        Assert.Equal({"SERVER", 42, "Simple", "OK"}, Rows("[WMIComputerName], [WMILoadPercentage], [CheckType], [CheckResult]", "CheckCPU").Single())
        Assert.Equal({"C:", "100", "200", 50, "Error"}, Rows("[WMIDeviceID], [WMIFreeSpace], [WMISize], [WMIPercentage], [CheckResult]", "CheckDisk").Single())
        Assert.Equal({"Application", 7, "error", "HMApp", "None", 3, "root", "disk failure"}, Rows("[WMILogFile], [WMIRecordNumber], [WMIType], [WMISourceName], [WMICategorystring], [WMIEventCode], [WMIUser], [WMIMessage]", "CheckEvent").Single())
        Assert.Equal({"512", 75, "OK"}, Rows("[WMIFreePhisicalMemory], [WMIPercentage], [CheckResult]", "CheckMemory").Single())
        Assert.Contains("CheckResult parameter is invalid", File.ReadAllText(LogFile))
        Assert.Equal({"HM Test", "Stopped", "Error"}, Rows("[ServiceName], [ServiceStatus], [CheckResult]", "CheckService").Single())
        ' Quotes are taken out of the values before they are stored.
        Assert.Equal({"Object created", "/tmp/its.log", "Error"}, Rows("[ChangeType], [FilePath], [CheckResult]", "CheckFileSystem").Single())
        Dim Custom = Rows("[CheckAlias], [CheckValue], [CheckResult], [CheckDate]", "CheckCustom").Single()
        Assert.Equal({"Backup", "Backup OK", "OK"}, Custom.Take(3))
        Assert.InRange(CDate(Custom(3)), Date.Now.AddMinutes(-1), Date.Now.AddMinutes(1))

        ' A refused login leaves the connections closed, with the server's error kept.
        Logger = SqlStandIn.Logger(Database)
        Logger.Password = "wrong"
        Logger.StartConn()
        Assert.Equal("Closed", Logger.ConnStatus)
        Assert.Contains("Login failed for user '" & Logger.Login & "'", Logger.ErrorLog)
        Assert.Contains("Login failed for user", File.ReadAllText(LogFile))
    End Sub

End Class
