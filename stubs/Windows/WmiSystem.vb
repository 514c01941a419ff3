' Stand-ins for the WMI classes Win32_ComputerSystem, Win32_OperatingSystem, Win32_Processor and
' the event log events (__InstanceCreationEvent of Win32_NTLogEvent), from this machine's real data:
' the machine name, /proc/meminfo, /proc/stat, /proc/cpuinfo and the event log.

Public Class Win32_ComputerSystem
    Public Property Name As String
End Class

Public Class Win32_OperatingSystem
    ' Both in KB, as WMI gives them.
    Public Property TotalVisibleMemorySize As ULong
    Public Property FreePhysicalMemory As ULong

    Friend Shared Function Now() As Win32_OperatingSystem
        Dim info As New Dictionary(Of String, ULong)
        For Each line As String In File.ReadAllLines("/proc/meminfo")
            Dim parts As String() = line.Split({":"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
            info(parts(0)) = CULng(parts(1))
        Next
        Return New Win32_OperatingSystem With {.TotalVisibleMemorySize = info("MemTotal"),
            .FreePhysicalMemory = If(info.ContainsKey("MemAvailable"), info("MemAvailable"), info("MemFree"))}
    End Function
End Class

Public Class Win32_Processor
    Public Property LoadPercentage As Integer
    Public Property Description As String
    Public Property Manufacturer As String
    Public Property CurrentClockSpeed As Object
    Public Property MaxClockSpeed As Object
    Public Property L2CacheSize As Object
    Public Property ProcessorID As Object
    Public Property Status As Object
    Public Property Availability As Object
    Public Property L2CacheSpeed As Object
    Public Property PowerManagementSupported As Object

    ' Load over a half-second sample of /proc/stat; the rest from the first processor in /proc/cpuinfo.
    Friend Shared Function Now() As Win32_Processor
        Dim first As Long() = CpuTimes()
        Threading.Thread.Sleep(500)
        Dim second As Long() = CpuTimes()
        Dim total As Long = second(0) - first(0)
        Dim cpu As New Win32_Processor
        cpu.LoadPercentage = If(total <= 0, 0, CInt(100 * (total - (second(1) - first(1))) / total))
        For Each line As String In File.ReadAllLines("/proc/cpuinfo")
            Dim i As Integer = line.IndexOf(":")
            If i < 0 Then
                If cpu.Description IsNot Nothing Then Exit For
                Continue For
            End If
            Dim value As String = line.Substring(i + 1).Trim()
            Select Case line.Substring(0, i).Trim()
                Case "model name" : cpu.Description = value
                Case "vendor_id" : cpu.Manufacturer = value
                Case "cpu MHz" : cpu.CurrentClockSpeed = CInt(Val(value))
                Case "cache size" : cpu.L2CacheSize = CInt(Val(value))
            End Select
        Next
        Return cpu
    End Function

    ' Total and idle (idle + iowait) jiffies of all processors.
    Private Shared Function CpuTimes() As Long()
        Dim fields As String() = File.ReadAllLines("/proc/stat")(0).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim total As Long = 0
        For i As Integer = 1 To fields.Length - 1
            total += CLng(fields(i))
        Next
        Return {total, CLng(fields(4)) + CLng(fields(5))}
    End Function
End Class

' An entry of the event log as WMI's Win32_NTLogEvent; absent values are DBNull.
Public Class Win32_NTLogEvent
    Public Property LogFile As String
    Public Property RecordNumber As Integer
    Public Property Type As String
    Public Property TimeGenerated As String
    Public Property SourceName As String
    Public Property CategoryString As Object
    Public Property EventCode As Integer
    Public Property User As Object
    Public Property Message As Object
    Public Property ComputerName As String

    Friend Sub New(ByVal log As String, ByVal entry As EventLogEntry)
        LogFile = log
        RecordNumber = entry.Index
        Select Case entry.EntryType
            Case EventLogEntryType.SuccessAudit : Type = "Audit Success"
            Case EventLogEntryType.FailureAudit : Type = "Audit Failure"
            Case Else : Type = entry.EntryType.ToString()
        End Select
        TimeGenerated = entry.TimeGenerated.ToUniversalTime().ToString("yyyyMMddHHmmss.ffffff") & "+000"
        SourceName = entry.Source
        CategoryString = If(entry.CategoryNumber = 0, CObj(DBNull.Value), entry.Category)
        EventCode = CInt(entry.InstanceId And &HFFFF)
        User = If(String.IsNullOrEmpty(entry.UserName), CObj(DBNull.Value), entry.UserName)
        Message = If(String.IsNullOrEmpty(entry.Message), CObj(DBNull.Value), entry.Message)
        ComputerName = entry.MachineName
    End Sub
End Class

Public Class SWbemInstanceCreationEvent
    Public Property TargetInstance As Object
End Class

' Source of the event log events: NextEvent waits until an entry is written after the query.
Public Class SWbemEventSource
    Private ReadOnly seen As New Dictionary(Of String, Integer)

    Friend Sub New()
        For Each log As EventLog In EventLog.GetEventLogs()
            seen(log.Log) = log.Entries.Count
        Next
    End Sub

    Public Function NextEvent(Optional ByVal iTimeoutMs As Integer = -1) As Object
        Dim waited As Integer = 0
        Do
            Try
                For Each log As EventLog In EventLog.GetEventLogs()
                    Dim count As Integer = If(seen.ContainsKey(log.Log), seen(log.Log), 0)
                    If log.Entries.Count > count Then
                        Dim instance As New Win32_NTLogEvent(log.Log, log.Entries(count))
                        seen(log.Log) = count + 1
                        Return New SWbemInstanceCreationEvent With {.TargetInstance = instance}
                    End If
                Next
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is NullReferenceException
                ' An entry still being written is read again on the next look.
            End Try
            If iTimeoutMs >= 0 AndAlso waited >= iTimeoutMs Then Throw New COMException("Timed out", &H80043001)
            Threading.Thread.Sleep(250)
            waited += 250
        Loop
    End Function
End Class
