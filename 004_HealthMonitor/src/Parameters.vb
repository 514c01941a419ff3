' Loads the monitor's configuration from the HKLM\SOFTWARE\HealthMonitor registry tree into public
' module fields that the rest of the program reads. readParameters reads notification, SQL logging
' and per-check settings one value at a time through the WScript.Shell COM object. It copies
' registry value lists (event filters, services, folders, file patterns) into arrays, then calls
' ReadStatus to load each check's stored status. If ReadStatus cannot read those status values, it
' calls ResetStatus and sets the in-memory status flags to True.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports DBLogging

Module Parameters
    ''' <summary>
    ''' ServiceArray uses row 1 for service value names and row 0 for their data, in columns 0 to
    ''' 150. EventFilters has the same two-row layout, but its size is set at load time.
    ''' </summary>
    Public ServiceArray(0 To 1, 0 To 150) As String, EventFilters(,) As String, NotificationSMTP, NotificationSender, NotificationSenderName, NotificationReceiver, NotificationSMTPUsername, NotificationSMTPPassword, DiskCheckType, CPUCheckType, NotificationLogFile, NotificationNETSENDReceiver, NotificationSMSReceiver, NotificationSMSComPort, NotificationScriptPath, NotificationScriptArguments, MSSQLServerName, MSSQLDBName, MSSQLLogin, MSSQLPassword, Priority, MessageString, strComputer, HostName, EventFilterLogic, MemoryCheckType, CustomCheck1FileName, CustomCheck1Alias, NotificationRule, NotificationTimeOut As String
    ''' <summary>
    ''' Filled from registry values by implicit conversion, so a value that cannot convert to Double
    ''' raises an error and stops the load.
    ''' </summary>
    Public DiskThreshold, CPUThreshold, MemoryThreshold As Double

    ''' <summary>
    ''' Writes to the local machine's ("." ) Application log under the source name "Application".
    ''' </summary>
    Public EventLog As New  _
    System.Diagnostics.EventLog("Application", ".", _
                                "Application")

    Public Version As String
    Public FileSystemWatchersArray() As IO.FileSystemWatcher
    Public MSSQLLoggingObj As New DBLogging.MSSQLLogging
    Public DiskCheckTime, ServiceCheckTime, CPUCheckTime, MemoryCheckTime, CustomCheck1Time As Integer
    ''' <summary>
    ''' readParameters and ReadStatus never assign these; they stay at their default until other
    ''' code sets them.
    ''' </summary>
    Public CPUCheckChangedStatus, MemoryCheckChangedStatus, ServiceCheckChangedStatus, DiskCheckChangedStatus, CustomCheck1ChangedStatus As DateTime
    Public FileCheckAttributes, FileCheckIncludeSubdirectories, CustomCheck1Enabled, EventCheckEnabled, DiskCheckEnabled, ServiceCheckEnabled, CPUCheckEnabled, MemoryCheckEnabled, FileCheckEnabled, FileCheckCreationTime, FileCheckDirectoryName, FileCheckFileName, FileCheckLastAccess, FileCheckLastWrite, FileCheckSecurity, FileCheckSize, NotificationMailEnabled, NotificationSMTPAuthenticated, NotificationLogFileEnabled, NotificationNETSENDEnabled, NotificationSMSEnabled, NotificationScriptEnabled, MSSQLEnabled As Boolean
    ''' <summary>
    ''' ReadStatus loads these from each check's CheckStatus value rather than from the main
    ''' settings.
    ''' </summary>
    Public DiskCheckStatus, ServiceCheckStatus, CPUCheckStatus, MemoryCheckStatus, CustomCheck1Status As Boolean
    ''' <summary>
    ''' Both start as zero-length arrays, so loops over them run zero times before a load. A load
    ''' that finds no entries leaves the previous contents in place.
    ''' </summary>
    Public FoldersArray() As String = New String(-1) {}, FilePatternsArray() As String = New String(-1) {}
    ''' <summary>
    ''' NumOfService is the last filled column index, not a count: three services give 2 and none
    ''' give -1.
    ''' </summary>
    Public NumOfService, EventFiltersNumber As Integer

    ''' <summary>
    ''' Returns True only if every registry read before the label succeeds. Any error returns False,
    ''' and fields already assigned keep their new values.
    ''' </summary>
    Public Function readParameters() As Boolean


        Dim oKey As Microsoft.Win32.RegistryKey
        ' Declared without a type, so these are late-bound Objects. Calls on them such as
        ' EnumValues and RegRead are resolved at run time.
        Dim oReg, ServiceArrayList, EventArrayList
        Dim FileArrayList() As String
        Dim strValueName
        Dim FilterCounter, FoldersNumber, FilePatternsNumber As Integer
        Dim objWSH

        ' Created before the error handler is set, so a failure here raises an exception instead
        ' of returning False.
        objWSH = CreateObject("Wscript.Shell")
        ' From here on, any error, including a missing value or a failed conversion, jumps
        ' straight to ReadParametersError.
        On Error GoTo ReadParametersError

        NotificationSender = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\Sender")
        NotificationSenderName = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SenderName")
        NotificationReceiver = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\Receiver")
        NotificationSMTP = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTP")
        ' RegRead returns an untyped value that VB converts to Boolean on assignment. A value that
        ' cannot convert counts as a read error.
        NotificationSMTPAuthenticated = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPAuthenticated")
        NotificationSMTPUsername = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPUsername")
        NotificationSMTPPassword = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPPassword")
        NotificationMailEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationMailEnabled")
        NotificationLogFile = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationLogFile")
        NotificationLogFileEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationLogFileEnabled")
        NotificationRule = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationRule")
        NotificationTimeOut = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationTimeOut")
        NotificationNETSENDReceiver = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationNETSENDReceiver")
        NotificationNETSENDEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationNETSENDEnabled")
        NotificationSMSReceiver = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSReceiver")
        NotificationSMSComPort = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSComPort")
        NotificationSMSEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSEnabled")
        NotificationScriptPath = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptPath")
        NotificationScriptArguments = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptArguments")
        NotificationScriptEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptEnabled")

        MSSQLServerName = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\ServerName")
        MSSQLDBName = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\DBName")
        MSSQLLogin = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\LoginAct")
        MSSQLPassword = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\LoginPwd")
        MSSQLEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\Enabled")

        DiskThreshold = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskThreshold")
        DiskCheckType = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckType")
        DiskCheckTime = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckTime")
        DiskCheckEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckEnabled")

        EventCheckEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckEvent\EventCheckEnabled")
        ' The number returned sizes EventFilters. The loop below writes one column per value name,
        ' so it must be at least the number of values under the key.
        EventFiltersNumber = CountSubKey("SOFTWARE\HealthMonitor\CheckEvent\Filters")
        EventFilterLogic = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckEvent\EventFilterLogic")
        FilterCounter = 0
        If EventFiltersNumber > 0 Then
            oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckEvent\Filters", False)
            EventArrayList = oKey.GetValueNames
            ' Two rows by EventFiltersNumber columns: a count of 3 gives columns 0 to 2. ReDim
            ' without Preserve discards any earlier filters.
            ReDim EventFilters(1, EventFiltersNumber - 1)
            For Each strValueName In EventArrayList
                ' Only the first two characters of the value name are kept. A name shorter than
                ' two characters is kept whole.
                EventFilters(1, FilterCounter) = Left(strValueName.ToString, 2)
                EventFilters(0, FilterCounter) = oKey.GetValue(strValueName)
                FilterCounter += 1
            Next
            oKey.Close()
        End If

        ServiceCheckTime = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckTime")
        ServiceCheckEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckEnabled")
        ' WMI StdRegProv lists the value names under a key. The first argument, -2147483646, is
        ' the HKEY_LOCAL_MACHINE hive constant.
        oReg = GetObject("winmgmts:root\default:StdRegProv")
        ' ServiceArrayList is filled by reference with the value names, or left as Nothing when
        ' the key has no values.
        oReg.EnumValues(-2147483646, "SOFTWARE\HealthMonitor\CheckService\ServiceList", ServiceArrayList)
        FilterCounter = 0
        ' ServiceArray has fixed bounds 0 to 150, so more than 151 service entries overflow it and
        ' the load fails. A key without values gives no list, and so no service.
        If ServiceArrayList IsNot Nothing Then
            For Each strValueName In ServiceArrayList
                ServiceArray(1, FilterCounter) = strValueName
                ' Each name's data is read back through WScript.Shell using the same path plus the
                ' value name.
                ServiceArray(0, FilterCounter) = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceList\" & strValueName)
                FilterCounter += 1
            Next
        End If
        ' After the loop, FilterCounter is one past the last filled column, so subtracting 1 gives
        ' the last valid index.
        NumOfService = FilterCounter - 1

        CPUThreshold = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUThreshold")
        CPUCheckType = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckType")
        CPUCheckTime = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckTime")
        CPUCheckEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckEnabled")

        MemoryThreshold = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryThreshold")
        MemoryCheckType = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckType")
        MemoryCheckTime = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckTime")
        MemoryCheckEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckEnabled")

        FileCheckEnabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FileCheckEnabled")
        FileCheckIncludeSubdirectories = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FileCheckIncludeSubdirectories")
        FileCheckAttributes = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckAttributes")
        FileCheckCreationTime = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckCreationTime")
        FileCheckDirectoryName = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckDirectoryName")
        FileCheckFileName = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckFileName")
        FileCheckLastAccess = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckLastAccess")
        FileCheckLastWrite = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckLastWrite")
        FileCheckSecurity = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckSecurity")
        FileCheckSize = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckSize")


        FoldersNumber = CountSubKey("SOFTWARE\HealthMonitor\CheckFiles\FolderList")
        If FoldersNumber > 0 Then
            oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckFiles\FolderList", False)
            FileArrayList = oKey.GetValueNames
            ' Sized from the count, then filled in value-name order. This array is replaced only
            ' when the count is above zero.
            ReDim FoldersArray(FoldersNumber - 1)
            FilterCounter = 0
            For Each strValueName In FileArrayList
                FoldersArray(FilterCounter) = oKey.GetValue(strValueName)
                FilterCounter += 1
            Next
            oKey.Close()

        End If

        FilePatternsNumber = CountSubKey("SOFTWARE\HealthMonitor\CheckFiles\FilePatternList")
        If FilePatternsNumber > 0 Then
            oKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckFiles\FilePatternList", False)
            ' FileArrayList is reused here; it now holds the pattern value names in place of the
            ' folder names.
            FileArrayList = oKey.GetValueNames
            ReDim FilePatternsArray(FilePatternsNumber - 1)
            FilterCounter = 0
            For Each strValueName In FileArrayList
                FilePatternsArray(FilterCounter) = oKey.GetValue(strValueName)
                FilterCounter += 1
            Next
            oKey.Close()

        End If

        CustomCheck1FileName = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1FileName")
        CustomCheck1Alias = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Alias")
        CustomCheck1Time = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Time")
        CustomCheck1Enabled = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Enabled")

        ' Runs last, after every setting is loaded. ReadStatus handles its own errors, so a status
        ' failure does not make this function return False.
        ReadStatus()

        Return True
ReadParametersError:
        Return False
    End Function
    ''' <summary>
    ''' Uses Try/Catch rather than On Error, so any failed status read leads to a reset instead of
    ''' propagating to the caller.
    ''' </summary>
    Private Sub ReadStatus()
        Dim objWSH
        Dim ReadStatusError As Exception

        Try
            objWSH = CreateObject("Wscript.Shell")
            ' Reads go in this order, so when one fails, the flags read before it already hold
            ' their registry values.
            DiskCheckStatus = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\CheckStatus")
            ServiceCheckStatus = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\CheckStatus")
            CPUCheckStatus = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CheckStatus")
            MemoryCheckStatus = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\CheckStatus")
            CustomCheck1Status = objWSH.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\CheckStatus")
        Catch ReadStatusError
            ' Passes True for all five checks' stored status values through WriteStringValue, so
            ' the next load can read them.
            ResetStatus()

            ' Only four flags are forced to True here. CustomCheck1Status keeps whatever value it
            ' had when the error occurred.
            DiskCheckStatus = True
            ServiceCheckStatus = True
            CPUCheckStatus = True
            MemoryCheckStatus = True
        End Try
    End Sub

    ''' <summary>
    ''' Called from ReadStatus's Catch block. Each check's CheckStatus path receives True, including
    ''' CheckCustom1, which the Catch block does not set in memory.
    ''' </summary>
    Private Sub ResetStatus()
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\CheckStatus", True)
    End Sub
End Module
