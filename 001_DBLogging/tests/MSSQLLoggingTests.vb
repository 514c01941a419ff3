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

End Class
