''' <summary>
''' Critical-error log of the library: appends to log.txt in the program's base folder, as the
''' service's own TextFileLogging does, and falls back to the event log when the file fails.
''' </summary>
Friend Module TextLogging

    Function TextFileLogging(ByVal MessageString) ' Used for critical errors logging
        Try
            IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt"), MessageString & vbCrLf)
        Catch ex As Exception
            EventLog.WriteEntry("HealthMonitor", ex.Message & vbCrLf & "-----------------" & vbCrLf & ex.ToString, EventLogEntryType.Error, 1111)
        End Try
    End Function

End Module
