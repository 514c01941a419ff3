' Health checks that query WMI on the configured host for local disks, services, processor load
' and memory, each returning "OK" when healthy or a report text when not. checkEvent blocks on a
' WMI event subscription, and InitCheckFile starts watchers whose handlers feed SubmitCheckFile;
' both send notifications themselves as matches arrive. checkCPU samples through checkCPUNow, and
' checkCustom1 runs an outside program and judges its output. Each check logs per-item status to
' the SQL logger when MSSQLEnabled is set, and caught exceptions go to TextFileLogging.
' Module-level state such as HostName, the filter logic, the folder and pattern arrays and
' MessageString is shared with the rest of the program.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Text.RegularExpressions

Module Checks
    'Check Disk
    Public Function checkDisk(ByVal DiskCheckTypePar As String, ByVal DiskThresholdPar As Long) As String
        ' WMI values are late bound, so sizes are held as Object and the arithmetic and
        ' comparisons below resolve at run time. The result is "OK" when no drive fails. Otherwise
        ' it is one header followed by a block per failing drive, with a rule line between blocks.
        Dim TotalSize, FreeSpace, UsedSpace, PercentageUsed As Object
        Dim Status As String
        ' DriveType 3 limits the query to local fixed disks, so removable, network and optical
        ' drives are not checked.
        Dim WmiQueryString As String = "SELECT * FROM Win32_LogicalDisk WHERE DriveType = 3"
        Dim returnValue As String = "OK"
        Try
            Dim objClass As Object = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\" & HostName & "\root\cimv2")
            Dim OC = objClass.ExecQuery(WmiQueryString)

            For Each objItem In OC

                ' Status is reset for each drive so that the value logged to SQL describes that
                ' drive alone, while returnValue collects results across all drives.
                Status = "OK"

                '***** Calculations
                FreeSpace = objItem.FreeSpace / 1048576
                TotalSize = objItem.Size / 1048576
                UsedSpace = TotalSize - FreeSpace
                ' Size and FreeSpace are in bytes, and dividing by 1048576 gives MB. With
                ' TotalSize 100000 and FreeSpace 25000, UsedSpace is 75000 MB and
                ' PercentageUsed is 75.
                PercentageUsed = (UsedSpace / TotalSize) * 100
                '*****

                'Check Logical Disk
                If DiskCheckTypePar = "Percentage" Then
                    ' In this mode the threshold is the minimum free percentage. With a threshold
                    ' of 10 the limit is 90, so a drive that is 92 percent used fails and a drive
                    ' that is 75 percent used passes.
                    If PercentageUsed > 100 - DiskThresholdPar Then
                        Status = "Error"
                        ' The first failing drive replaces "OK" with the header, and later ones
                        ' only add a separator, so callers can test for "OK" to tell whether
                        ' anything failed.
                        If returnValue = "OK" Then
                            returnValue = "Check Disk Notification at " & Date.Now() & vbCrLf & vbCrLf
                        Else
                            returnValue = returnValue & "________________________________________________" & vbCrLf
                        End If
                        returnValue = returnValue & "DriveType: " & vbTab & "Local hard disk." & vbCrLf & _
                                                  "Drive " & objItem.DeviceID & vbCrLf & _
                                                  "File System: " & vbTab & objItem.FileSystem & vbCrLf & _
                                                  "Drive Size = " & Int(TotalSize) & "Mb" & vbCrLf & _
                                                  "Current free space = " & Int(FreeSpace) & " Mb" & vbCrLf & _
                                                  "Volume Name = " & objItem.VolumeName & vbCrLf & _
                                                  "Percentage Used = " & PercentageUsed & vbCrLf
                    End If
                Else
                    ' Any other check type compares free space in MB directly against the
                    ' threshold. With a threshold of 5000, a drive with 4200 MB free fails.
                    If FreeSpace < DiskThresholdPar Then
                        Status = "Error"
                        If returnValue = "OK" Then
                            returnValue = "Check Disk Notification at " & Date.Now() & vbCrLf & vbCrLf
                        Else
                            returnValue = returnValue & "________________________________________________" & vbCrLf
                        End If
                        returnValue = returnValue & "DriveType: " & vbTab & "Local hard disk." & vbCrLf & _
                                                  "Drive " & objItem.DeviceID & vbCrLf & _
                                                  "File System: " & vbTab & objItem.FileSystem & vbCrLf & _
                                                  "Drive Size = " & Int(TotalSize) & "Mb" & vbCrLf & _
                                                  "Current free space = " & Int(FreeSpace) & " Mb" & vbCrLf & _
                                                  "Volume Name = " & objItem.VolumeName & vbCrLf & _
                                                  "Percentage Used = " & PercentageUsed & vbCrLf
                    End If
                End If

                ' Every drive is logged, healthy or not, with its sizes truncated to whole MB.
                If MSSQLEnabled Then
                    MSSQLLoggingObj.Log_CheckDisk(HostName, objItem.DeviceID, Int(FreeSpace), Int(TotalSize), PercentageUsed, Status)
                End If

            Next

        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & "QueryString = " & WmiQueryString & vbCrLf & _
                                                  exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
            ' Disks that could not be checked are not reported healthy.
            If returnValue = "OK" Then returnValue = "Check Disk Error at " & Date.Now() & vbCrLf & exp.Message
        End Try
        Return returnValue
    End Function

    'Check Events with advanced filtering
    Public Function checkEvent(ByVal FilteredID As String(,), ByVal N_Of_Filters As Integer) As String
        ' Subscribes to the creation of each new event log entry and handles the entries one at a
        ' time. It sends a notification for each entry that FilterEvents passes instead of
        ' collecting a report.
        Dim objItem, objEvent As Object
        Dim objWMIService As Object
        Dim Category As String
        Dim message As String
        Dim User As String
        Dim EventClass As Object
        Dim mail As String

        Try
            ' The Security privilege is requested here in addition to Backup, and the connection
            ' goes to strComputer.
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate,(Security,Backup)}!\\" & strComputer & "\root\cimv2")
            EventClass = objWMIService.ExecNotificationQuery("select * from __InstanceCreationEvent " & _
                 " where TargetInstance isa  'Win32_NTLogEvent'")

            ' The loop runs until NextEvent or later code throws. Only then does the function
            ' return, giving the last mail built or Nothing if none was built.
            While True

                ' NextEvent blocks until a new entry is written, so this call holds the calling
                ' thread for as long as the subscription lasts.
                objEvent = EventClass.NextEvent()

                objItem = objEvent.TargetInstance

                ' Properties that WMI reports as DBNull are replaced with placeholders, so the
                ' filters and the message text below always get a string.
                If IsDBNull(objItem.CategoryString) Then
                    Category = "None"
                Else
                    Category = objItem.CategoryString
                End If

                If IsDBNull(objItem.User) Then
                    User = "N/A"
                Else
                    User = objItem.User
                End If

                If IsDBNull(objItem.Message) Then
                    message = "N/A"
                Else
                    message = objItem.Message
                End If

                ' The filter receives the placeholder values, so a category filter of "None"
                ' matches entries that have no category.
                If FilterEvents(objItem.EventCode, Category, objItem.SourceName, objItem.Type, message, FilteredID, N_Of_Filters) Then


                    ' Each matching entry gets its own mail, built from scratch and sent at once
                    ' with high priority. The body ends with search links built from the event
                    ' code and source name.
                    mail = "Check Event Notification at " & Date.Now() & vbCrLf & vbCrLf
                    mail &= "Log File:        " & objItem.LogFile & vbCrLf & _
                    "Record Number:   " & objItem.RecordNumber & vbCrLf & _
                    "Type:            " & objItem.Type & vbCrLf & _
                    "Time Generated:  " & objItem.TimeGenerated & vbCrLf & _
                    "Source:          " & objItem.SourceName & vbCrLf & _
                    "Category:        " & Category & vbCrLf & _
                    "Category String: " & objItem.CategoryString & vbCrLf & _
                    "Event:           " & objItem.EventCode & vbCrLf & _
                    "User:            " & User & vbCrLf & _
                    "Computer:        " & objItem.ComputerName & vbCrLf & _
                    "Message:         " & message & vbCrLf & vbCrLf & _
                    "Useful links:    " & vbCrLf & _
                    "<a href=http://support.microsoft.com/search/default.aspx?Query=event+id+" & objItem.EventCode & "&KeywordType=ALL&maxResults=50&Titles=false>Search Microsoft Support for this Error</a>" & vbCrLf & _
                    "<a href=http://www.eventid.net/display.asp?eventid=" & objItem.eventcode & "&Source=" & objItem.sourcename & ">Search EventID.net for this Error</a>" & vbCrLf & _
                    "<a href=http://groups.google.com/groups?q=event+id+" & objItem.eventcode & "+" & objItem.sourcename & ">Search Google for this Error</a>"

                    SendNotification("Check Event", mail, "High")
                    If MSSQLEnabled Then
                        MSSQLLoggingObj.Log_CheckEvent(HostName, objItem.LogFile, objItem.RecordNumber, objItem.Type, objItem.TimeGenerated, objItem.SourceName, Category, objItem.EventCode, User, message)
                    End If
                End If
                objItem = Nothing
            End While

        Catch objWmiErr As Exception
            TextFileLogging(Date.Now() & vbCrLf & objWmiErr.Message & vbCrLf & objWmiErr.ToString)
        End Try

        Return mail
    End Function


    'Filter Events
    Private Function FilterEvents(ByVal ID As String, ByVal Category As String, ByVal Source As String, ByVal Type As String, ByVal Message As String, ByVal FilteredID As String(,), ByVal N_Of_Filters As Integer) As Boolean
        ' FilteredID holds one filter per column: row 0 is the value to match and row 1 is its
        ' kind, "ID", "CA", "SO", "TY" or "ME". A kind outside those five is ignored.
        Dim returnValue As Boolean
        ' In Exclusion mode an event passes unless some filter matches it. Any other setting lets
        ' an event pass only when some filter matches. With zero filters, Exclusion passes every
        ' event and the other mode passes none.
        If EventFilterLogic = "Exclusion" Then
            returnValue = True
            While N_Of_Filters > 0
                ' Decrementing before use turns the count into the last valid index, so a count of
                ' 3 reads columns 2, 1 and 0. Every hit writes the same value, so the order of the
                ' filters does not change the outcome.
                N_Of_Filters = N_Of_Filters - 1
                ' With filters ("100", "ID") and ("disk", "ME"), an event with code 7 whose
                ' message is "Disk error" matches the ME filter. Exclusion then returns False and
                ' the other mode returns True.
                Select Case FilteredID(1, N_Of_Filters)
                    Case "ID"
                        ' Event codes are compared as exact strings, while category, source and
                        ' type are compared case-insensitively through UCase.
                        If ID = FilteredID(0, N_Of_Filters) Then
                            returnValue = False
                        End If
                    Case "CA"
                        If UCase(Category) = UCase(FilteredID(0, N_Of_Filters)) Then
                            returnValue = False
                        End If
                    Case "SO"
                        If UCase(Source) = UCase(FilteredID(0, N_Of_Filters)) Then
                            returnValue = False
                        End If
                    Case "TY"
                        If UCase(Type) = UCase(FilteredID(0, N_Of_Filters)) Then
                            returnValue = False
                        End If
                    Case "ME"
                        ' ME is a substring test: InStr returns the 1-based position of the filter
                        ' text in the message, or 0 when the text is absent.
                        If InStr(UCase(Message), UCase(FilteredID(0, N_Of_Filters))) <> 0 Then
                            returnValue = False
                        End If
                End Select
            End While
        Else
            returnValue = False
            While N_Of_Filters > 0
                N_Of_Filters = N_Of_Filters - 1
                Select Case FilteredID(1, N_Of_Filters)
                    Case "ID"
                        If ID = FilteredID(0, N_Of_Filters) Then
                            returnValue = True
                        End If
                    Case "CA"
                        If UCase(Category) = UCase(FilteredID(0, N_Of_Filters)) Then
                            returnValue = True
                        End If
                    Case "SO"
                        If UCase(Source) = UCase(FilteredID(0, N_Of_Filters)) Then
                            returnValue = True
                        End If
                    Case "TY"
                        If UCase(Type) = UCase(FilteredID(0, N_Of_Filters)) Then
                            returnValue = True
                        End If
                    Case "ME"
                        If InStr(UCase(Message), UCase(FilteredID(0, N_Of_Filters))) <> 0 Then
                            returnValue = True
                        End If
                End Select
            End While
        End If
        Return returnValue
    End Function

    'Check Service(s)
    Public Function checkService(ByVal QueryStringWhereClause As String) As String
        ' Follows the checkDisk convention: "OK" when every selected service is running, otherwise
        ' a header and one block per service that is not.
        Dim objWMIService, objItem As Object
        Dim WmiQueryString As String = "Select * from Win32_Service WHERE"
        Dim returnValue As String = "OK"

        Try
            ' The clause is appended right after WHERE with nothing between, so it has to begin
            ' with a space. For example, " StartMode='Auto'" gives "Select * from Win32_Service
            ' WHERE StartMode='Auto'".
            WmiQueryString = WmiQueryString & QueryStringWhereClause
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\" & HostName & "\root\cimv2")
            Dim objItems = objWMIService.ExecQuery(WmiQueryString)

            For Each objItem In objItems
                Dim Status As String = "OK"
                ' Any state other than "Running", such as "Stopped" or "Start Pending", counts as
                ' a failure.
                If objItem.State <> "Running" Then
                    Status = "Error"
                    If returnValue = "OK" Then
                        returnValue = "Check Service Notification at " & Date.Now() & vbCrLf & vbCrLf
                    Else
                        returnValue = returnValue & "------------------------------------------------" & vbCrLf
                    End If
                    returnValue = returnValue & "Service Name: " & vbTab & objItem.displayname & vbCrLf & _
                                              "   Status: " & vbTab & objItem.State & vbCrLf
                End If
                ' Each service is logged with its own Status, so running services appear in SQL as
                ' "OK".
                If MSSQLEnabled Then
                    MSSQLLoggingObj.Log_CheckService(HostName, objItem.displayname, objItem.State, Status)
                End If
            Next
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
            ' Services that could not be checked are not reported healthy.
            If returnValue = "OK" Then returnValue = "Check Service Error at " & Date.Now() & vbCrLf & exp.Message
        End Try
        Return returnValue
    End Function

    'Single Check CPU Usage
    Public Function checkCPU(ByVal CPUCheckTypePar As String, ByVal CPUThresholdPar As Long) As String
        ' Returns "OK" or the alert text from checkCPUNow. returnValue ends up as "OK" or "Error"
        ' and is used only for the SQL log.
        Dim returnValue As String = "OK"
        Dim StatusString As String = "OK"
        Dim Occurrences As Integer
        ' The check type sets how many samples must all exceed the threshold. An unknown type
        ' leaves Occurrences at 0, which behaves like "Simple": one sample and no retry.
        Select Case CPUCheckTypePar
            Case "Simple"
                Occurrences = 1
            Case "Medium"
                Occurrences = 2
            Case "Accurate"
                Occurrences = 3
        End Select
        Dim CPUValue As String
        returnValue = checkCPUNow(CPUThresholdPar, CPUValue)
        ' Sampling stops at the first sample under the threshold, so "Accurate" takes up to three
        ' samples over about 10 seconds and alerts only if all three are high. If the first sample
        ' is high and the second is normal, the loop ends with "OK".
        While Occurrences > 1 And returnValue <> "OK"
            System.Threading.Thread.Sleep(5000)
            returnValue = checkCPUNow(CPUThresholdPar, CPUValue)
            Occurrences -= 1
        End While
        If returnValue <> "OK" Then
            ' The alert text from the last sample becomes the caller's result.
            StatusString = returnValue
            returnValue = "Error"

        End If
        If MSSQLEnabled Then
            ' CPUValue holds the load of the last processor read in the last sample.
            MSSQLLoggingObj.Log_CheckCPU(HostName, CPUValue, CPUCheckTypePar, returnValue)
        End If
        Return StatusString
    End Function

    'Check CPU NOW (Single Instance)
    Public Function checkCPUNow(ByVal CPUThresholdPar As Long, ByRef CPUValue As String) As String
        ' Checks every processor in one pass and returns "OK" or the alert text. CPUValue is
        ' passed by reference so that checkCPU can log the reading.
        Dim query, queryResults As Object
        query = "SELECT * FROM Win32_Processor"
        Dim returnValue As String
        Try
            Dim objClass As Object = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\" & HostName & "\root\cimv2")
            Dim OC = objClass.ExecQuery(query)
            returnValue = "OK"

            For Each queryResults In OC

                ' Each processor overwrites CPUValue and, when it is over the limit, the
                ' module-level MessageString. With several processors, the last one read decides
                ' both.
                CPUValue = queryResults.LoadPercentage

                ' The reading must be strictly above the threshold. With a threshold of 80, a load
                ' of 80 passes and a load of 81 fails.
                If queryResults.LoadPercentage > CInt(CPUThresholdPar) Then
                    MessageString = "Check CPU Error at " & Date.Now & vbCrLf
                    MessageString = MessageString & "Load Percentage: " & queryResults.LoadPercentage & "%" & vbCrLf & vbCrLf
                    MessageString = MessageString & "Description: " & queryResults.Description & vbCrLf
                    MessageString = MessageString & "Processor ID: " & queryResults.ProcessorID & vbCrLf
                    MessageString = MessageString & "Status: " & queryResults.Status & vbCrLf
                    MessageString = MessageString & "Manufacturer: " & queryResults.Manufacturer & vbCrLf
                    MessageString = MessageString & "Availability: " & AvailabilityToString(queryResults.Availability) & vbCrLf
                    MessageString = MessageString & "Current Clock Speed: " & queryResults.CurrentClockSpeed & " MHz" & vbCrLf
                    MessageString = MessageString & "Maximum Clock Speed: " & queryResults.MaxClockSpeed & vbCrLf
                    MessageString = MessageString & "Level 2 Cache Size: " & queryResults.L2CacheSize & vbCrLf
                    MessageString = MessageString & "Level 2 Cache Speed: " & queryResults.L2CacheSpeed & vbCrLf
                    MessageString = MessageString & "Power Management Supported: " & queryResults.PowerManagementSupported

                    returnValue = MessageString
                End If
            Next
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
            ' A failed query returns an error text, which checkCPU treats like a high reading and
            ' samples again.
            returnValue = "Check CPU Error at " & Date.Now & vbCrLf & exp.Message
        End Try
        Return returnValue
    End Function

    'Availability Code to String
    Private Function AvailabilityToString(ByVal Code As Integer) As String
        ' Codes 1 and 2 and any value outside 1 to 17 all give "Unknown".
        Select Case Code
            Case 1, 2
                AvailabilityToString = "Unknown"
            Case 3
                AvailabilityToString = "Running/Full Power"
            Case 4
                AvailabilityToString = "Warning"
            Case 5
                AvailabilityToString = "In Test"
            Case 6
                AvailabilityToString = "Not Applicable"
            Case 7
                AvailabilityToString = "Power Off"
            Case 8
                AvailabilityToString = "Off Line"
            Case 9
                AvailabilityToString = "Off Duty"
            Case 10
                AvailabilityToString = "Degraded"
            Case 11
                AvailabilityToString = "Not Installed"
            Case 12
                AvailabilityToString = "Install Error"
            Case 13
                AvailabilityToString = "Power Save - Unknown"
            Case 14
                AvailabilityToString = "Power Save - Low Power Mode"
            Case 15
                AvailabilityToString = "Power Save - Standby"
            Case 16
                AvailabilityToString = "Power Cycle"
            Case 17
                AvailabilityToString = "Power Save - Warning"
            Case Else
                AvailabilityToString = "Unknown"
        End Select
    End Function

    'Check Memory
    Public Function checkMemory(ByVal MemoryCheckTypePar As String, ByVal MemoryThresholdPar As Long) As String
        ' Uses the same result layout and threshold modes as checkDisk, applied to the physical
        ' memory of each operating system instance. TotalVisibleMemorySize and FreePhysicalMemory
        ' are in KB, so dividing by 1024 gives MB.
        Dim WmiQueryString As String = "SELECT * FROM Win32_OperatingSystem"
        Dim TotalSize, AvailableMemory, UsedMemory, PercentageUsed As Object
        Dim Status As String
        Dim returnValue As String = "OK"

        Try
            Dim objClass As Object = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\" & HostName & "\root\cimv2")
            Dim OC = objClass.ExecQuery(WmiQueryString)

            For Each objItem In OC
                '***** Calculations
                Status = "OK"
                TotalSize = objItem.TotalVisibleMemorySize / 1024
                AvailableMemory = objItem.FreePhysicalMemory / 1024
                UsedMemory = TotalSize - AvailableMemory
                ' With 8388608 KB total and 2097152 KB free, TotalSize is 8192 MB, AvailableMemory
                ' is 2048 MB, UsedMemory is 6144 MB and PercentageUsed is 75.
                PercentageUsed = (UsedMemory / TotalSize) * 100
                '*****
                If MemoryCheckTypePar = "Percentage" Then
                    ' As with disks, the threshold here is the minimum free percentage: with a
                    ' threshold of 20, the check fails at more than 80 percent used.
                    If PercentageUsed > (100 - MemoryThresholdPar) Then
                        Status = "Error"
                        If returnValue = "OK" Then
                            returnValue = "Check Memory Notification at " & Date.Now() & vbCrLf & vbCrLf
                        Else
                            returnValue = returnValue & "________________________________________________" & vbCrLf
                        End If
                        returnValue = returnValue & "Total Memory = " & Int(TotalSize) & " Mb" & vbCrLf & _
                                                  "Available Memory = " & Int(AvailableMemory) & " Mb" & vbCrLf & _
                                                  "Percentage Used = " & PercentageUsed & vbCrLf
                    End If
                Else
                    ' Otherwise the threshold is a floor on available memory in MB.
                    If AvailableMemory < MemoryThresholdPar Then
                        Status = "Error"
                        If returnValue = "OK" Then
                            returnValue = "Check Memory Notification at " & Date.Now() & vbCrLf & vbCrLf
                        Else
                            returnValue = returnValue & "________________________________________________" & vbCrLf
                        End If
                        'Available Memory in Mb.
                        returnValue = returnValue & "Total Memory = " & Int(TotalSize) & " Mb" & vbCrLf & _
                                                  "Available Memory = " & Int(AvailableMemory) & " Mb" & vbCrLf & _
                                                  "Percentage Used = " & PercentageUsed & vbCrLf
                    End If
                End If
                If MSSQLEnabled Then
                    ' AvailableMemory goes to the log unrounded, unlike the whole-MB values shown
                    ' in the report.
                    MSSQLLoggingObj.Log_CheckMemory(HostName, AvailableMemory, PercentageUsed, Status)
                End If
            Next
        Catch exp As Exception
            ' An exception here is only logged. The result keeps what was built so far, which is
            ' "OK" if the failure came before any alert.
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try
        Return returnValue
    End Function

    'Setup FileSystemWatchers
    Public Sub InitCheckFile()
        ' Creates one watcher per entry of FoldersArray and stores it in the module-level
        ' FileSystemWatchersArray at the same index. It must run after FoldersArray and the
        ' FileCheck settings are loaded. Because the Try wraps the whole loop, an exception stops
        ' the loop, and the watchers already created stay active.
        Dim watcherCounter As Integer = 0
        Try
            ReDim FileSystemWatchersArray(FoldersArray.Length - 1)
            For Each Folder In FoldersArray
                FileSystemWatchersArray(watcherCounter) = New FileSystemWatcher
                FileSystemWatchersArray(watcherCounter).Path = Folder

                ' Each NotifyFilters flag survives only if the matching setting shares its bits. A
                ' setting of True, which converts to -1 with all bits set, keeps the flag, and
                ' False, which is 0, drops it.
                FileSystemWatchersArray(watcherCounter).NotifyFilter = (NotifyFilters.Attributes And FileCheckAttributes) Or _
                                                                (NotifyFilters.CreationTime And FileCheckCreationTime) Or _
                                                                (NotifyFilters.DirectoryName And FileCheckDirectoryName) Or _
                                                                (NotifyFilters.FileName And FileCheckFileName) Or _
                                                                (NotifyFilters.LastAccess And FileCheckLastAccess) Or _
                                                                (NotifyFilters.LastWrite And FileCheckLastWrite) Or _
                                                                (NotifyFilters.Security And FileCheckSecurity) Or _
                                                                (NotifyFilters.Size And FileCheckSize)


                FileSystemWatchersArray(watcherCounter).IncludeSubdirectories = FileCheckIncludeSubdirectories
                ' An empty filter watches every file name. Name matching is done later by
                ' SubmitCheckFile against FilePatternsArray.
                FileSystemWatchersArray(watcherCounter).Filter = ""
                AddHandler FileSystemWatchersArray(watcherCounter).Changed, AddressOf OnChanged
                AddHandler FileSystemWatchersArray(watcherCounter).Created, AddressOf OnCreated
                AddHandler FileSystemWatchersArray(watcherCounter).Deleted, AddressOf OnDeleted
                AddHandler FileSystemWatchersArray(watcherCounter).Renamed, AddressOf OnRenamed
                ' Raising is switched on only after all four handlers are attached, so no event
                ' arrives without a handler.
                FileSystemWatchersArray(watcherCounter).EnableRaisingEvents = True
                watcherCounter += 1
            Next
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try
    End Sub

    '<OnChanged Handler>
    Private Sub OnChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            ' Watcher events arrive on thread-pool threads, so each handler catches and logs
            ' everything instead of letting an exception escape there.
            SubmitCheckFile(e.ChangeType, e.FullPath, e.Name, "", "")
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try
    End Sub
    '<OnCreated Handler>
    Private Sub OnCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            SubmitCheckFile(e.ChangeType, e.FullPath, e.Name, "", "")
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try

    End Sub
    '<OnDeleted Handler>
    Private Sub OnDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        Try
            SubmitCheckFile(e.ChangeType, e.FullPath, e.Name, "", "")
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try

    End Sub
    '<OnRenamed Handler>
    Private Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Try
            ' Only renames carry the previous path and name; the other handlers pass empty
            ' strings.
            SubmitCheckFile(e.ChangeType, e.FullPath, e.Name, e.OldFullPath, e.OldName)
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try
    End Sub

    '<Submit Check File>
    Private Sub SubmitCheckFile(ByVal ChangeType As System.IO.WatcherChangeTypes, ByVal FullPath As String, ByVal Name As String, ByVal OldFullPath As String, ByVal OldName As String)
        'Filename filter with wildcards
        Dim pattern As String = ""
        'Match result
        Dim MatchResult As Boolean = False

        ' A change is reported only when the file name matches an entry of FilePatternsArray. A
        ' match sets Status to "Error", and every change is logged to SQL either way.
        Dim ReturnValue As String = "OK"
        Dim Status As String = "OK"

        Try
            For Each pattern In FilePatternsArray
                ' Wildcards are turned into a regex: "*" becomes \w*, "?" becomes \w+, and then
                ' dots are escaped, so "*.log" becomes \w*\.log. The dot escape runs last, and the
                ' earlier replacements contain no dots, so it only touches dots from the original
                ' pattern.
                pattern = pattern.Replace("*", "\w*")
                pattern = pattern.Replace("?", "\w+")
                pattern = pattern.Replace(".", "\.")
                Dim reg As New Regex(pattern, RegexOptions.IgnoreCase)
                ' IsMatch is not anchored and ignores case, so the pattern may match any part of
                ' the name: \w*\.log matches "App.LOG" and also "app.log.old".
                MatchResult = reg.IsMatch(Name)
                ' The first matching pattern ends the search.
                If MatchResult Then Exit For
            Next

            If MatchResult Then
                Status = "Error"
                ReturnValue = "Check File Notification at " & Date.Now() & vbCrLf & vbCrLf
                ReturnValue &= "File/Folder: " & FullPath & vbCrLf
                ReturnValue &= "Change Type: " & ChangeTypeDescription(ChangeType) & vbCrLf
                ' Only a rename adds the old full path to the message.
                If ChangeType = System.IO.WatcherChangeTypes.Renamed Then
                    ReturnValue &= "Old Name: " & OldFullPath & vbCrLf
                End If
                ReturnValue &= vbCrLf
                SendNotification("Check File", ReturnValue, "High")
            End If
            If MSSQLEnabled Then
                MSSQLLoggingObj.Log_CheckFileSystem(HostName, ChangeTypeDescription(ChangeType), FullPath, Status)
            End If

        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try
    End Sub

    '<Change Type Description>
    Private Function ChangeTypeDescription(ByVal changeType As System.IO.WatcherChangeTypes) As String
        Try
            ' A flag combination that is not one of these five leaves the function's result as
            ' Nothing.
            Select Case changeType
                Case WatcherChangeTypes.All
                    ChangeTypeDescription = "All changes"
                Case WatcherChangeTypes.Changed
                    ChangeTypeDescription = "Object changed (changes to size, attributes, security settings, last write, or last access time)"
                Case WatcherChangeTypes.Created
                    ChangeTypeDescription = "Object created"
                Case WatcherChangeTypes.Deleted
                    ChangeTypeDescription = "Object deleted"
                Case WatcherChangeTypes.Renamed
                    ChangeTypeDescription = "Object renamed"
            End Select
        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
        End Try
    End Function

    'Custom Check 1
    Public Function checkCustom1(ByVal Filename As String, ByVal Parameters As String) As String
        ' Runs the configured program or script and treats its standard output as the result. The
        ' check passes only when the output contains "OK".
        Dim myprocess As New Process()

        Dim ReturnValue As String = "OK"
        Dim Status As String = "OK"
        Dim strResult As String = ""
        Try
            ' Files ending in .vbs, in any case, run through cscript with the path quoted, and
            ' Parameters is not passed in that case.
            If UCase(Right(Filename, 4)) = ".VBS" Then
                myprocess.StartInfo.FileName = "cscript.exe"
                myprocess.StartInfo.Arguments = Chr(34) + Filename + Chr(34)
            Else
                myprocess.StartInfo.FileName = Filename
                myprocess.StartInfo.Arguments = Parameters
            End If
            ' UseShellExecute must be False for standard output to be redirected.
            myprocess.StartInfo.UseShellExecute = False
            myprocess.StartInfo.RedirectStandardOutput = True
            myprocess.Start()
            ' Reading to the end before waiting keeps a full output pipe from stalling the child.
            ' The read waits at most 30 seconds; a program whose output has not ended by then is
            ' stopped and gives no output. WaitForExit then waits at most 30 seconds.
            Dim Output = myprocess.StandardOutput.ReadToEndAsync()
            If Output.Wait(30000) Then strResult = Output.Result Else myprocess.Kill()
            myprocess.WaitForExit(30000)

            ' The test is a substring search, so output such as "Status: OK" passes, while empty
            ' output or output without "OK" fails. strResult stays empty after a timeout, so a
            ' program that was killed fails.
            If (strResult = "") Or (InStr(strResult, "OK") = 0) Then
                ReturnValue = "Check " & CustomCheck1Alias & " Error at " & Date.Now() & vbCrLf & "Output = " & strResult
                Status = "Error"
            End If
            If MSSQLEnabled Then
                MSSQLLoggingObj.Log_CheckCustom(HostName, CustomCheck1Alias, strResult, Status)
            End If

        Catch exp As Exception
            TextFileLogging(Date.Now() & vbCrLf & exp.Message & vbCrLf & exp.ToString() & vbCrLf & "-----------------")
            ' A program that cannot be run is a failed check.
            ReturnValue = "Check " & CustomCheck1Alias & " Error at " & Date.Now() & vbCrLf & exp.Message
        End Try
        ' Dispose runs after the Try block, both on success and after a caught exception.
        myprocess.Dispose()

        Return ReturnValue
    End Function

End Module
