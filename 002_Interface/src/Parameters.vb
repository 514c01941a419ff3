''' <summary>
''' Holds the monitor's settings as shared module variables and moves them between memory and the
''' HKLM\SOFTWARE\HealthMonitor registry tree. readParameters fills the variables from the registry
''' and ends by calling ReadStatus for the check status flags. writeParameters stores them back and
''' clears LoadedDefaultParameters when every write succeeds. loadDefaultParameters fills them with
''' built-in values and sets that flag. Lists are kept as arrays whose second index is the entry,
''' and the event filter and service writes loop over their counters rather than the array bounds,
''' so any code that changes one of those lists must update its counter too.
''' </summary>
Module Parameters

    'Global pamareters flag
    Public LoadedDefaultParameters As Boolean = False

    ''' <summary>
    ''' Service list as two rows of 151 columns (indexes 0 to 150). Row 1 holds a service name and
    ''' row 0 its stored value; the defaults put "1" there for services whose start mode is Auto and
    ''' "0" for the rest. Only columns 0 through NumOfService are in use.
    ''' </summary>
    Public ServiceArray(1, 150) As String

    'Check Disks parameters
    Public DiskThreshold As Double
    Public DiskCheckTime As Integer
    Public DiskCheckEnabled As Boolean
    Public DiskCheckType As String
    ''' <summary>
    ''' The status flags are not read with the other settings. ReadStatus reads them from each
    ''' check's CheckStatus value, and when that read fails they are all set to True.
    ''' </summary>
    Public DiskCheckStatus As Boolean

    'Check Events parameters
    Public EventCheckEnabled As Boolean
    ''' <summary>
    ''' Event filters by column. Row 0 holds the filter value and row 1 a two-letter type code (ID,
    ''' SO, CA, TY or ME). The code also becomes the prefix of the registry value name, so filter 3
    ''' of type ID is stored as ID_3.
    ''' </summary>
    Public EventFilters(,) As String
    ''' <summary>
    ''' Number of filter columns. writeParameters loops from 0 to this value minus one, so it must
    ''' match the second dimension of EventFilters.
    ''' </summary>
    Public EventFiltersNumber As Integer
    Public EventFilterLogic As String

    'Check Services parameters
    Public ServiceCheckTime As Integer
    Public ServiceCheckEnabled As Boolean
    ''' <summary>
    ''' This is the index of the last used ServiceArray column, not a count. Three services give 2,
    ''' and an empty list gives -1, which makes the write loop run no times.
    ''' </summary>
    Public NumOfService As Integer 'Maximum 150
    Public ServiceCheckStatus As Boolean

    'Check CPU parameters
    Public CPUThreshold As Double
    Public CPUCheckTime As Integer
    Public CPUCheckEnabled As Boolean
    Public CPUCheckType As String
    Public CPUCheckStatus As Boolean

    'Check Memory parameters
    Public MemoryThreshold As Double
    Public MemoryCheckTime As Integer
    Public MemoryCheckEnabled As Boolean
    Public MemoryCheckType As String
    Public MemoryCheckStatus As Boolean

    'Check Files parameters
    Public FileCheckEnabled As Boolean
    ''' <summary>
    ''' Each flag matches one value under CheckFiles\ChangesToCheck. loadDefaultParameters sets none
    ''' of them, so they keep their earlier contents when defaults are loaded.
    ''' </summary>
    Public FileCheckAttributes As Boolean
    Public FileCheckCreationTime As Boolean
    Public FileCheckDirectoryName As Boolean
    Public FileCheckFileName As Boolean
    Public FileCheckLastAccess As Boolean
    Public FileCheckLastWrite As Boolean
    Public FileCheckSecurity As Boolean
    Public FileCheckSize As Boolean
    ''' <summary>
    ''' An upper bound of -1 makes both lists start empty with Length 0. writeParameters writes no
    ''' entries for them until a read or a caller fills them.
    ''' </summary>
    Public FoldersArray(-1) As String
    Public FilePatternsArray(-1) As String
    Public FileCheckIncludeSubdirectories As Boolean

    'Check Custom1 parameters
    Public CustomCheck1FileName As String
    Public CustomCheck1Alias As String
    Public CustomCheck1Time As Integer
    Public CustomCheck1Enabled As Boolean
    Public CustomCheck1Status As Boolean

    'Notification parameters
    Public NotificationSMTP As String
    Public NotificationSender As String
    Public NotificationSenderName As String
    Public NotificationReceiver As String
    Public NotificationSMTPUsername As String
    Public NotificationSMTPPassword As String
    Public NotificationMailEnabled As Boolean
    Public NotificationSMTPAuthenticated As Boolean

    ''' <summary>
    ''' The defaults place this file in the application folder.
    ''' </summary>
    Public NotificationLogFile As String
    Public NotificationLogFileEnabled As Boolean

    Public NotificationRule As String
    Public NotificationTimeOut As String

    Public NotificationNETSENDReceiver As String
    Public NotificationNETSENDEnabled As Boolean

    Public NotificationSMSReceiver As String
    Public NotificationSMSComPort As String
    Public NotificationSMSEnabled As Boolean

    Public NotificationScriptPath As String
    Public NotificationScriptArguments As String
    Public NotificationScriptEnabled As Boolean

    'Logging Parameters
    Public MSSQLEnabled As Boolean
    Public MSSQLServerName As String
    Public MSSQLDBName As String
    Public MSSQLLogin As String
    Public MSSQLPassword As String

    ''' <summary>
    ''' Holds the latest message text. writeParameters sets it to the error text that it also sends
    ''' to the event log.
    ''' </summary>
    Public MessageString As String

    ''' <summary>
    ''' This value is not stored under the HealthMonitor key. It mirrors whether a HealthMonitor
    ''' value exists in the Windows Run key: see CheckRunOnStartup and the end of writeParameters.
    ''' </summary>
    Public RunOnStartup As Boolean
    Public CheckUpdateOnStartup As Boolean

    'Proxy parameters
    Public ProxyAuthenticated As Boolean
    Public ProxyAddress As String
    Public ProxyPort As String
    Public ProxyUser As String
    Public ProxyPassword As String

    'Version
    Public Release As String

    'Read Parameters From Registry
    Public Function readParameters() As Boolean
        ' Loads every setting from the registry and returns True. It returns False as soon as any
        ' single read raises an error; values read before that point stay set, later ones keep
        ' their old contents, and ReadStatus is skipped. Single values go through the
        ' Wscript.Shell COM object with full HKLM paths, while the lists use the .NET Registry
        ' classes and WMI with hive-relative paths.
        Dim ServiceBuffer, AllServices
        Dim RegReadShell
        Dim foldersAndFiles() As String
        Dim foldersNumber As Integer
        Dim filesNumber As Integer
        Dim reg As Microsoft.Win32.RegistryKey
        ' Left untyped so it can take items both from the list that WMI returns and from the .NET
        ' string array of value names.
        Dim name
        Dim sName As String

        ' Late-bound COM object. Each RegRead result is converted to the type of the variable it
        ' is assigned to.
        RegReadShell = CreateObject("Wscript.Shell")
        ' Set after the COM object is created, so from here any failing read, including one for a
        ' value that does not exist, jumps to ReadParametersError.
        On Error GoTo ReadParametersError

        'Read Notification parameters
        NotificationSender = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\Sender")
        NotificationSenderName = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SenderName")
        NotificationReceiver = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\Receiver")
        NotificationSMTP = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTP")
        NotificationSMTPAuthenticated = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPAuthenticated")
        NotificationSMTPUsername = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPUsername")
        NotificationSMTPPassword = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPPassword")
        NotificationMailEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationMailEnabled")

        NotificationLogFile = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationLogFile")
        NotificationLogFileEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationLogFileEnabled")

        NotificationRule = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationRule")
        NotificationTimeOut = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationTimeOut")

        NotificationNETSENDReceiver = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationNETSENDReceiver")
        NotificationNETSENDEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationNETSENDEnabled")

        NotificationSMSReceiver = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSReceiver")
        NotificationSMSComPort = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSComPort")
        NotificationSMSEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSEnabled")

        'Read Script parameters
        NotificationScriptPath = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptPath")
        NotificationScriptArguments = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptArguments")
        NotificationScriptEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptEnabled")

        'Read Log parameters
        MSSQLServerName = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\ServerName")
        MSSQLDBName = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\DBName")
        MSSQLLogin = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\LoginAct")
        MSSQLPassword = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\LoginPwd")
        MSSQLEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\Enabled")

        'Read CheckDisk Parameters
        DiskThreshold = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskThreshold")
        DiskCheckType = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckType")
        DiskCheckTime = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckTime")
        DiskCheckEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckEnabled")

        'Read CheckEvent Parameters

        EventCheckEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckEvent\EventCheckEnabled")
        ' The returned count sizes the filter array below and becomes EventFiltersNumber. The loop
        ' then fills one column for each value name found under the Filters key.
        EventFiltersNumber = CountSubKey("SOFTWARE\HealthMonitor\CheckEvent\Filters")
        EventFilterLogic = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckEvent\EventFilterLogic")
        Dim k As Integer

        k = 0
        ' With no filters, no key is opened and EventFilters keeps whatever it held before.
        If EventFiltersNumber > 0 Then
            reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckEvent\Filters", False)
            AllServices = reg.GetValueNames()
            ReDim EventFilters(1, EventFiltersNumber - 1)
            For Each ServiceBuffer In AllServices
                ' Only the first two characters of the value name are kept, which gives back the
                ' type code that writeParameters put in front. A value named SO_11 holding Perflib
                ' becomes type SO with value Perflib. The number after the underscore is dropped,
                ' so the column order follows GetValueNames.
                EventFilters(1, k) = Left(ServiceBuffer.ToString, 2)
                EventFilters(0, k) = reg.GetValue(ServiceBuffer)
                k = k + 1
            Next
            reg.Close()
        End If

        'Read CheckService Parameters
        ServiceCheckTime = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckTime")
        ServiceCheckEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckEnabled")

        'Read ServiceList

        Dim oReg

        ' The WMI registry provider is used here because EnumValues hands back all value names of
        ' a key at once through its third argument.
        oReg = GetObject("winmgmts:root\default:StdRegProv")

        ' Hive constant that StdRegProv expects for HKEY_LOCAL_MACHINE.
        Const HKEY_LOCAL_MACHINE = &H80000002
        Const strKeyPath = "SOFTWARE\HealthMonitor\CheckService\ServiceList"

        oReg.EnumValues(HKEY_LOCAL_MACHINE, strKeyPath, AllServices)
        k = 0
        ' A key without values gives no list, and so no service.
        If AllServices IsNot Nothing Then
            For Each name In AllServices
                sName = name
                ' Each value name is a service name and goes into row 1. Its data, read again
                ' through RegRead, goes into row 0 of the same column.
                ServiceArray(1, k) = (sName)
                ServiceArray(0, k) = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceList\" & name)
                k = k + 1
            Next
        End If
        ' Turns the count into the last used index: four values leave k at 4 and NumOfService at
        ' 3, and none leave it at -1.
        NumOfService = k - 1

        'Read CheckCPU Parameters
        CPUThreshold = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUThreshold")
        CPUCheckType = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckType")
        CPUCheckTime = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckTime")
        CPUCheckEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckEnabled")

        'Read CheckMemory Parameters
        MemoryThreshold = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryThreshold")
        MemoryCheckType = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckType")
        MemoryCheckTime = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckTime")
        MemoryCheckEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckEnabled")

        'Read CheckFiles Parameters
        FileCheckEnabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FileCheckEnabled")
        FileCheckIncludeSubdirectories = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FileCheckIncludeSubdirectories")
        FileCheckAttributes = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckAttributes")
        FileCheckCreationTime = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckCreationTime")
        FileCheckDirectoryName = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckDirectoryName")
        FileCheckFileName = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckFileName")
        FileCheckLastAccess = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckLastAccess")
        FileCheckLastWrite = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckLastWrite")
        FileCheckSecurity = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckSecurity")
        FileCheckSize = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckSize")
        ' Value names are read in GetValueNames order and only their data is kept. The names
        ' themselves (0, 1, 2 and so on, as writeParameters writes them) are dropped.
        foldersNumber = CountSubKey("SOFTWARE\HealthMonitor\CheckFiles\FolderList")
        If foldersNumber > 0 Then
            reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckFiles\FolderList", False)
            foldersAndFiles = reg.GetValueNames()
            ' ReDim without Preserve discards the previous list, so afterwards the array holds
            ' only what the registry has.
            ReDim FoldersArray(foldersNumber - 1)
            k = 0
            For Each name In foldersAndFiles
                FoldersArray(k) = reg.GetValue(name)
                k = k + 1
            Next
            reg.Close()
        End If

        ' The file patterns follow the same steps as the folders, from their own key and into
        ' their own array.
        filesNumber = CountSubKey("SOFTWARE\HealthMonitor\CheckFiles\FilePatternList")
        If filesNumber > 0 Then
            reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\CheckFiles\FilePatternList", False)
            foldersAndFiles = reg.GetValueNames()
            ReDim FilePatternsArray(filesNumber - 1)
            k = 0
            For Each name In foldersAndFiles
                FilePatternsArray(k) = reg.GetValue(name)
                k = k + 1
            Next
            reg.Close()
        End If

        'Read CheckCustom1 Parameters
        CustomCheck1FileName = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1FileName")
        CustomCheck1Alias = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Alias")
        CustomCheck1Time = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Time")
        CustomCheck1Enabled = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Enabled")

        ' Taken from the presence of a value in the Windows Run key, not from a HealthMonitor
        ' setting.
        RunOnStartup = CheckRunOnStartup()
        CheckUpdateOnStartup = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\General\CheckUpdateOnStartup")

        'Read Proxy Paramters
        ProxyAuthenticated = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\General\ProxyAuthenticated")
        ProxyAddress = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\General\ProxyAddress")
        ProxyPort = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\General\ProxyPort")
        ProxyUser = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\General\ProxyUser")
        ProxyPassword = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\General\ProxyPassword")

        ' The status flags are read last, and only when every setting above was read without
        ' error.
        ReadStatus()

        Return (True)

' Reached only through On Error; the normal path returns just before this label.
ReadParametersError:
        Return (False)
    End Function

    'Read Status from Registry
    '
    Public Sub ReadStatus()
        ' Reads the five check status flags. Any exception, such as a missing value, makes it
        ' rewrite the stored flags through ResetStatus and set all five flags in memory to True.
        Dim RegReadShell 'Object Component Shell To Interact With Registry
        Try
            RegReadShell = CreateObject("Wscript.Shell")
            DiskCheckStatus = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckDisk\CheckStatus")
            ServiceCheckStatus = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckService\CheckStatus")
            CPUCheckStatus = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CheckStatus")
            MemoryCheckStatus = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckMemory\CheckStatus")
            CustomCheck1Status = RegReadShell.RegRead("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\CheckStatus")

        Catch ex As Exception
            ' ResetStatus writes True for the service, disk, memory and CPU checks only. The
            ' custom check flag is set to True in memory but not written back.
            ResetStatus()
            DiskCheckStatus = True
            ServiceCheckStatus = True
            CPUCheckStatus = True
            MemoryCheckStatus = True
            CustomCheck1Status = True
        End Try
    End Sub

    'Reset all status to true
    '
    Private Sub ResetStatus()
        ' Writes True to the CheckStatus value of four checks. The results of WriteStringValue are
        ' not checked here.
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\CheckStatus", True)
        WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CheckStatus", True)
    End Sub

    ''' <summary>
    ''' Writes every setting back to the registry. It returns True only if each WriteStringValue and
    ''' deleteValues call returned True and no runtime error occurred. Results are combined with
    ''' And, which does not short-circuit, so after one write fails the remaining writes are still
    ''' attempted.
    ''' </summary>
    Public Function writeParameters() As Boolean
        Dim i, k As Integer
        Dim eventFilterCounter As String
        Dim success As Boolean
        Dim folderListLenght As Integer
        Dim patterListLenght As Integer
        success = True
        ' Any runtime error among the writes jumps to WriteParametersError, which logs the error
        ' and returns False.
        On Error GoTo WriteParametersError

        'Write CheckDisk Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskThreshold", DiskThreshold)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckType", DiskCheckType)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckTime", DiskCheckTime)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckEnabled", DiskCheckEnabled)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\DiskCheckStatus", DiskCheckStatus)

        'Write CheckEvent Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckEvent\EventCheckEnabled", EventCheckEnabled)
        ' Filters are written under names built from their current index, so the old values are
        ' cleared first. Otherwise a list that shrank from five filters to three would leave the
        ' entries numbered 3 and 4 behind, and readParameters would load them again.
        If ExistKey("SOFTWARE\HealthMonitor\CheckEvent\Filters") Then success = success And deleteValues("SOFTWARE\HealthMonitor\CheckEvent\Filters")
        For i = 0 To EventFiltersNumber - 1
            ' The type code picks the prefix that readParameters later cuts back with Left. A
            ' column of type CA at index 4 is written as Filters\CA_4.
            Select Case EventFilters(1, i)
                Case "ID"
                    eventFilterCounter = "HKLM\SOFTWARE\HealthMonitor\CheckEvent\Filters\ID_" & i
                Case "SO"
                    eventFilterCounter = "HKLM\SOFTWARE\HealthMonitor\CheckEvent\Filters\SO_" & i
                Case "CA"
                    eventFilterCounter = "HKLM\SOFTWARE\HealthMonitor\CheckEvent\Filters\CA_" & i
                Case "TY"
                    eventFilterCounter = "HKLM\SOFTWARE\HealthMonitor\CheckEvent\Filters\TY_" & i
                Case "ME"
                    eventFilterCounter = "HKLM\SOFTWARE\HealthMonitor\CheckEvent\Filters\ME_" & i
            End Select
            success = success And WriteStringValue(eventFilterCounter, EventFilters(0, i))
        Next
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckEvent\EventFilterLogic", EventFilterLogic)

        'Write Notification parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\Sender", NotificationSender)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\SenderName", NotificationSenderName)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\Receiver", NotificationReceiver)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\SMTP", NotificationSMTP)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPAuthenticated", NotificationSMTPAuthenticated)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPUsername", NotificationSMTPUsername)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\SMTPPassword", NotificationSMTPPassword)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationMailEnabled", NotificationMailEnabled)

        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationLogFile", NotificationLogFile)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationLogFileEnabled", NotificationLogFileEnabled)

        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationRule", NotificationRule)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationTimeOut", NotificationTimeOut)

        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationNETSENDReceiver", NotificationNETSENDReceiver)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationNETSENDEnabled", NotificationNETSENDEnabled)

        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSReceiver", NotificationSMSReceiver)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSComPort", NotificationSMSComPort)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationSMSEnabled", NotificationSMSEnabled)

        'Write Script parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptPath", NotificationScriptPath)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptArguments", NotificationScriptArguments)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Notification\NotificationScriptEnabled", NotificationScriptEnabled)

        'Write Log parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\ServerName", MSSQLServerName)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\DBName", MSSQLDBName)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\LoginAct", MSSQLLogin)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\LoginPwd", MSSQLPassword)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Logging\MSSQL\Enabled", MSSQLEnabled)

        'Write CheckService Parameters
        For k = 0 To NumOfService
            ' Each service is written as a value named after its row 1 entry, holding its row 0
            ' entry. With NumOfService at -1 the loop body never runs.
            success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceList\" & ServiceArray(1, k), ServiceArray(0, k))
        Next

        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckTime", ServiceCheckTime)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckEnabled", ServiceCheckEnabled)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\ServiceCheckStatus", ServiceCheckStatus)

        'Write CheckCPU Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUThreshold", CPUThreshold)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckType", CPUCheckType)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckTime", CPUCheckTime)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckEnabled", CPUCheckEnabled)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CPUCheckStatus", CPUCheckStatus)

        'Write CheckMemory Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryThreshold", MemoryThreshold)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckType", MemoryCheckType)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckTime", MemoryCheckTime)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckEnabled", MemoryCheckEnabled)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\MemoryCheckStatus", MemoryCheckStatus)

        'Write CheckFiles Parameters
        ' Old folders and patterns are removed first, as the event filters are, so one removed in
        ' memory is not read back on the next load.
        If ExistKey("SOFTWARE\HealthMonitor\CheckFiles\FolderList") Then success = success And deleteValues("SOFTWARE\HealthMonitor\CheckFiles\FolderList")
        If ExistKey("SOFTWARE\HealthMonitor\CheckFiles\FilePatternList") Then success = success And deleteValues("SOFTWARE\HealthMonitor\CheckFiles\FilePatternList")
        ' Folders and patterns are written using the array Length rather than a counter, under the
        ' value names 0, 1, 2 in array order. This is the order readParameters reads them back in.
        folderListLenght = FoldersArray.Length
        If folderListLenght > 0 Then ' only if the array has elements
            For i = 0 To folderListLenght - 1
                success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FolderList\" & i.ToString, FoldersArray(i))
            Next
        End If

        patterListLenght = FilePatternsArray.Length
        If patterListLenght > 0 Then ' only if the array has elements
            For i = 0 To patterListLenght - 1
                success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FilePatternList\" & i.ToString, FilePatternsArray(i))
            Next
        End If

        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FileCheckEnabled", FileCheckEnabled)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\FileCheckIncludeSubdirectories", FileCheckIncludeSubdirectories)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckAttributes", FileCheckAttributes)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckCreationTime", FileCheckCreationTime)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckDirectoryName", FileCheckDirectoryName)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckFileName", FileCheckFileName)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckLastAccess", FileCheckLastAccess)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckLastWrite", FileCheckLastWrite)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckSecurity", FileCheckSecurity)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckFiles\ChangesToCheck\FileCheckSize", FileCheckSize)

        'Write CheckCustom1 Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1FileName", CustomCheck1FileName)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Alias", CustomCheck1Alias)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Time", CustomCheck1Time)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\Custom1Enabled", CustomCheck1Enabled)

        'Write General Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\General\CheckUpdateOnStartup", CheckUpdateOnStartup)

        'Write Proxy Parameters
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\General\ProxyAuthenticated", ProxyAuthenticated)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\General\ProxyAddress", ProxyAddress)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\General\ProxyPort", ProxyPort)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\General\ProxyUser", ProxyUser)
        success = success And WriteStringValue("HKLM\SOFTWARE\HealthMonitor\General\ProxyPassword", ProxyPassword)

        ' This is the only write outside the HealthMonitor key. The Run value holds the current
        ' executable path, and CheckRunOnStartup detects whether it is present on the next read.
        ' The result of deleteValue is not added to success.
        If RunOnStartup Then
            success = success And WriteStringValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\HealthMonitor", Application.ExecutablePath)
        Else
            deleteValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\HealthMonitor")
        End If

        ' Once every write succeeded, the settings in memory are stored in the registry, so they no
        ' longer count as unsaved defaults.
        If success Then LoadedDefaultParameters = False

        ' When success is False, this empty branch lets control fall through to the
        ' WriteParametersError label. A write that returned False is then logged and reported the
        ' same way as a runtime error.
        If success = False Then
        Else
            Return (success)
        End If

WriteParametersError:
        success = False
        MessageString = "Errors writing parameters on registry"
        ' Written under the event source HealthMonitor with event ID 1111.
        EventLog.WriteEntry("HealthMonitor", MessageString, EventLogEntryType.Error, 1111)
        Return (success)
    End Function

    ' Load the default parameters
    '
    Public Function loadDefaultParameters()
        ' Fills the settings with built-in values without touching the registry, and marks them as
        ' unsaved through LoadedDefaultParameters until writeParameters succeeds. It also rebuilds
        ' the service list from the services found on this machine. Settings not assigned here,
        ' such as the file check options, the SMTP credentials and most SQL logging values, keep
        ' whatever they held before.
        TextFileLogging(Now & " - Loading Default Parameters")

        ' writeParameters clears this flag again once every write succeeds.
        LoadedDefaultParameters = True

        '=//// GENERAL PARAMETERS ////

        'Notification Parameters
        NotificationSender = "HealthMonitor@mydomain.com"
        NotificationSenderName = "HealthMonitor"
        NotificationReceiver = "Administrator@mydomain.com"
        NotificationSMTP = "[my smtp server address]"
        NotificationSMTPAuthenticated = False
        NotificationMailEnabled = False

        ' The log path follows the application folder: a program started from C:\HM gets
        ' C:\HM\Notification.log.
        NotificationLogFile = Application.StartupPath & "\Notification.log"
        NotificationLogFileEnabled = False

        NotificationNETSENDReceiver = ""
        NotificationNETSENDEnabled = False

        NotificationSMSReceiver = ""
        NotificationSMSComPort = ""
        NotificationSMSEnabled = False

        NotificationScriptPath = ""
        NotificationScriptArguments = ""
        NotificationScriptEnabled = False

        NotificationRule = "3"
        NotificationTimeOut = "3 Hour"

        'MSSQL Paramiters
        MSSQLDBName = "Healthmonitor"

        '=//// DISK PARAMETERS ////
        DiskThreshold = 10
        DiskCheckType = "Percentage"
        DiskCheckTime = 3600
        DiskCheckEnabled = True
        DiskCheckStatus = True

        '=//// EVENT PARAMETERS ////
        EventCheckEnabled = True
        ' The count and the ReDim must agree with the thirteen pairs below. Each pair sets the
        ' type code in row 1 and the value in row 0.
        EventFiltersNumber = 13
        ReDim EventFilters(1, EventFiltersNumber - 1)
        EventFilters(1, 0) = "TY" : EventFilters(0, 0) = "Information"
        EventFilters(1, 1) = "ID" : EventFilters(0, 1) = "100"
        EventFilters(1, 2) = "ID" : EventFilters(0, 2) = "36"
        EventFilters(1, 3) = "ID" : EventFilters(0, 3) = "312"
        EventFilters(1, 4) = "ID" : EventFilters(0, 4) = "318"
        EventFilters(1, 5) = "ID" : EventFilters(0, 5) = "537"
        EventFilters(1, 6) = "ID" : EventFilters(0, 6) = "680"
        EventFilters(1, 7) = "ID" : EventFilters(0, 7) = "8021"
        EventFilters(1, 8) = "ID" : EventFilters(0, 8) = "10006"
        EventFilters(1, 9) = "ID" : EventFilters(0, 9) = "36871"
        EventFilters(1, 10) = "SO" : EventFilters(0, 10) = "Perflib"
        EventFilters(1, 11) = "SO" : EventFilters(0, 11) = "MRxSmb"
        EventFilters(1, 12) = "SO" : EventFilters(0, 12) = "Security"
        EventFilterLogic = "Exclusion"

        '=//// SERVICES PARAMETERS ////
        ServiceCheckTime = 600
        ServiceCheckEnabled = True
        ServiceCheckStatus = True
        ' Starts at 0 and is used as the next free column while the WMI loop runs. After the loop
        ' it is turned back into a last index.
        NumOfService = 0

        ' The query below lists the services of the local machine through WMI, using impersonation
        ' and requesting the Backup privilege.
        Dim objWMIService, objItem, objItems

        'Connect to the local WMI service
        objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\.\root\cimv2")

        'Get List of Services
        objItems = objWMIService.ExecQuery("SELECT * FROM Win32_Service")

        For Each objItem In objItems
            ' Keeps the writes inside ServiceArray's upper bound of 150. After column 150 is
            ' filled the counter is 151 and the next service ends the loop, so at most 151
            ' services are kept.
            If NumOfService > 150 Then Exit For
            ' Services set to start automatically get "1" in row 0 and all others get "0". Row 1
            ' gets the display name, so that is the name writeParameters later uses for the
            ' registry value.
            If objItem.StartMode = "Auto" Then
                ServiceArray(0, NumOfService) = "1"
            Else
                ServiceArray(0, NumOfService) = "0"
            End If
            ServiceArray(1, NumOfService) = objItem.DisplayName
            NumOfService = NumOfService + 1
        Next
        ' For example, 120 services leave the counter at 120 and NumOfService at 119. A machine
        ' with more than 151 services ends with 150, and a query that returns nothing leaves -1.
        NumOfService = NumOfService - 1

        '=//// CPU PARAMETERS ////
        CPUThreshold = 90
        CPUCheckType = "Medium"
        CPUCheckTime = 600
        CPUCheckEnabled = True
        CPUCheckStatus = True

        '=//// MEMORY PARAMETERS ////        
        MemoryThreshold = 20
        MemoryCheckType = "Percentage"
        MemoryCheckTime = 600
        MemoryCheckEnabled = True
        MemoryCheckStatus = True

        '=//// CUSTOM1 PARAMETERS ////
        CustomCheck1FileName = ""
        CustomCheck1Alias = "Custom Check 1"
        CustomCheck1Time = 600
        CustomCheck1Enabled = False
        CustomCheck1Status = True

        '=//// REGSTRY GENERAL PARAMETERS ////
        RunOnStartup = True

        '=//// WEB UPDATE GENERAL PARAMETERS ////
        CheckUpdateOnStartup = True

        '=//// PROXY PARAMETERS ////
        ProxyAuthenticated = False
        ProxyAddress = ""
        ProxyPort = ""
        ProxyUser = ""
        ProxyPassword = ""
    End Function

    ''' <summary>
    ''' Reports whether a value named HealthMonitor exists under the machine's Run key. ExistValue
    ''' takes a hive-relative path and a value name, and any exception is reported as False.
    ''' </summary>
    Public Function CheckRunOnStartup() As Boolean
        Try
            If ExistValue("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "HealthMonitor") = True Then
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            Return (False)
        End Try
    End Function
End Module
