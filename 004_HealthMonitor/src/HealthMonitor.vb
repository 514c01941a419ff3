Imports System.ServiceProcess
Imports System.Timers
Imports System.Threading

Public Class HealthMonitor
    Inherits System.ServiceProcess.ServiceBase

    'Threads (a background thread, so the event check does not keep the stopped service's process alive)
    Dim CheckEventThread As Thread = New Thread(AddressOf SubmitCheckEvent) With {.IsBackground = True}

#Region " Component Designer generated code "

    'Required by the Component Designer.
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Dispose overrides the Dispose method of the base component layer.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' As there is only one service defined in this service application, the process will contain only
        ' one SERVICE_TABLE_ENTRY structure.

        ' NOTE: To add other drivers to this process, add an entry for each of them here.
        '
        ' The name you register with the system (not the ServiceName) property here) corresponds to the
        ' the name you provide to "NET START". For example ("NET START SimpleService" (without the quotes))

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New HealthMonitor}

        ' Startup the services ( The application blocks here until the ServiceState becomes Stopped).
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    Friend WithEvents CheckServiceTimer As System.Timers.Timer
    Friend WithEvents CheckCPUTimer As System.Timers.Timer
    Friend WithEvents CheckMemoryTimer As System.Timers.Timer
    Friend WithEvents CheckDiskTimer As System.Timers.Timer
    Friend WithEvents CheckCustom1Timer As System.Timers.Timer

    ' Required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CheckDiskTimer = New System.Timers.Timer
        Me.CheckServiceTimer = New System.Timers.Timer
        Me.CheckMemoryTimer = New System.Timers.Timer
        Me.CheckCPUTimer = New System.Timers.Timer
        Me.CheckCustom1Timer = New System.Timers.Timer
        CType(Me.CheckDiskTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckServiceTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckMemoryTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckCPUTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckCustom1Timer, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'CheckDiskTimer
        '
        Me.CheckDiskTimer.Interval = 1000
        '
        'CheckServiceTimer
        '
        '
        'CheckMemoryTimer
        '
        Me.CheckMemoryTimer.Interval = 1000
        '
        'CheckCPUTimer
        '
        Me.CheckCPUTimer.Interval = 1000
        '
        'CheckCustom1Timer
        '
        Me.CheckCustom1Timer.Interval = 1000
        '
        'HealthMonitor
        '
        Me.ServiceName = "HealthMonitor"
        CType(Me.CheckDiskTimer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckServiceTimer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckMemoryTimer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckCPUTimer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckCustom1Timer, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

#End Region

    ''' <summary>
    ''' Any exception below ends startup early, so checks after the failing step stay off while the
    ''' service still reports as running.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Try
            ' On start, the Interval are equal to the CheckTime parameter

            Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            TextFileLogging(Now() & vbCrLf & "Starting HealthMonitor " & Version & vbCrLf & "-----------------")

            ' create event log source for application log
            If Not System.Diagnostics.EventLog.SourceExists("HealthMonitor") Then
                ' The event source has to exist before the WriteEntry calls below can use it.
                System.Diagnostics.EventLog.CreateEventSource("HealthMonitor", "Application")
            End If

            ' Default Computer Name
            strComputer = "."

            ' strComputer is set to "." just above, so the host name is always read from WMI on
            ' the local machine.
            If strComputer = "." Then
                GetHostname()
            End If


            ' Init State of registry for controlling HealthMonitor
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\CheckStatus", True)
            ' Every check starts as passing in the registry, before its first run.
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckDisk\CheckStatus", True)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\CheckStatus", True)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CheckStatus", True)
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\CheckStatus", True)


            ' Change timestamps start at service start and are handed to ProcessNotificationEngine
            ' on each run.
            DiskCheckChangedStatus = Now()
            CPUCheckChangedStatus = Now()
            ServiceCheckChangedStatus = Now()
            MemoryCheckChangedStatus = Now()
            CustomCheck1ChangedStatus = Now()


            'Reading Parameters

            If readParameters() = False Then
                ' On a parameter error no timer or thread is started, so the service keeps running
                ' but checks nothing.
                System.Diagnostics.EventLog.WriteEntry("HealthMonitor", "Error reading parameters, system is not checked", EventLogEntryType.Error, 1111)
                Exit Sub
            End If
            ' Init Checks
            If DiskCheckEnabled Then
                ' Check times are in seconds and timer intervals in milliseconds, so 60 becomes
                ' 60000.
                CheckDiskTimer.Interval = DiskCheckTime * 1000
                CheckDiskTimer.Enabled = True
            End If

            If EventCheckEnabled Then
                ' The event check has no timer; it runs on a thread created once with this
                ' instance.
                CheckEventThread.Start()
            End If

            If ServiceCheckEnabled Then
                CheckServiceTimer.Interval = ServiceCheckTime * 1000
                CheckServiceTimer.Enabled = True
            End If

            If CPUCheckEnabled Then
                CheckCPUTimer.Interval = CPUCheckTime * 1000
                CheckCPUTimer.Enabled = True
            End If

            If MemoryCheckEnabled Then
                CheckMemoryTimer.Interval = MemoryCheckTime * 1000
                CheckMemoryTimer.Enabled = True
            End If

            If FileCheckEnabled Then
                ' The file check is set up once here rather than polled by a timer.
                InitCheckFile()

            End If

            If CustomCheck1Enabled Then
                CheckCustom1Timer.Interval = CustomCheck1Time * 1000
                CheckCustom1Timer.Enabled = True
            End If

            'Open SQL Server Connection if necessary
            If MSSQLEnabled Then
                MSSQLLoggingObj.SQLServerName = MSSQLServerName
                MSSQLLoggingObj.Database = MSSQLDBName
                MSSQLLoggingObj.Login = MSSQLLogin
                MSSQLLoggingObj.Password = MSSQLPassword
                MSSQLLoggingObj.StartConn()

                ' After a failed connection, SQL logging stays off for this run, so OnStop does
                ' not try to close it.
                If MSSQLLoggingObj.ConnStatus <> "Open" Then
                    MSSQLEnabled = False
                    System.Diagnostics.EventLog.WriteEntry("HealthMonitor", "Failed to connect to SQL server" & vbCrLf & MSSQLLoggingObj.ErrorLog, EventLogEntryType.Error, 1111)
                End If


            End If


        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try

    End Sub

    Protected Overrides Sub OnStop()
        TextFileLogging(Now() & vbCrLf & "Stopping HealthMonitor " & Version & vbCrLf & "-----------------")
        ' Disabling a timer stops further Elapsed events, but a handler that is already running
        ' may still finish.
        CheckDiskTimer.Enabled = False
        ' The event check's thread is ended when it still runs; one that has finished or never
        ' started is left as it is.
        If EventCheckEnabled AndAlso CheckEventThread.IsAlive Then
            CheckEventThread.Abort()
        End If
        CheckServiceTimer.Enabled = False
        CheckCPUTimer.Enabled = False
        CheckMemoryTimer.Enabled = False
        CheckCustom1Timer.Enabled = False
        If MSSQLEnabled Then
            MSSQLLoggingObj.StopConn()
        End If
    End Sub

    Private Sub CheckServiceTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles CheckServiceTimer.Elapsed
        'Timer set to a 1 Millisecond to reinit after a change of parameters
        If CheckServiceTimer.Interval = 1 Then
            CheckServiceTimer.Stop()
            CheckServiceTimer.Interval = ServiceCheckTime * 1000
            CheckServiceTimer.Start()
        End If
        SubmitCheckServices()
    End Sub

    Private Sub CheckDiskTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles CheckDiskTimer.Elapsed
        SubmitCheckDisk()
    End Sub

    Private Sub CheckMemoryTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles CheckMemoryTimer.Elapsed
        SubmitCheckMemory()
    End Sub

    Private Sub CheckCPUTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles CheckCPUTimer.Elapsed
        SubmitCheckCPU()
    End Sub

    Private Sub CheckCustom1Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles CheckCustom1Timer.Elapsed
        SubmitCheckCustom1()
    End Sub

    Private Sub SubmitCheckDisk()
        Dim CheckDiskStatus As String
        Try
            CheckDiskStatus = checkDisk(DiskCheckType, DiskThreshold)

            ' This is called before the stored status is overwritten below, so the engine sees the
            ' previous result and can detect a change.
            ProcessNotificationEngine(CheckDiskStatus, "Check Disk", DiskCheckStatus, DiskCheckChangedStatus)

            ' Any result other than exactly "OK" counts as a failure.
            If CheckDiskStatus = "OK" Then
                DiskCheckStatus = True
            Else

                DiskCheckStatus = False
            End If

            ' Registry key names are not case-sensitive, so "Checkdisk" is the same key that
            ' OnStart writes.
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\Checkdisk\CheckStatus", DiskCheckStatus)

        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try
    End Sub

    Private Sub SubmitCheckServices()
        Dim ServiceFilter, CheckServiceStatus As String
        Dim TempCount, HasTerm As Integer
        Try

            TempCount = 0
            ServiceFilter = ""
            HasTerm = 0

            ' The loop is inclusive, so NumOfService is the last index rather than a count. Row 0
            ' holds the "1" selection flag and row 1 the display name. HasTerm keeps OR off the
            ' first term; for services A and B the filter is " DisplayName ='A' OR DisplayName='B'".
            For TempCount = 0 To NumOfService
                If ServiceArray(0, TempCount) = "1" And HasTerm = 1 Then
                    ' Backslashes are doubled before quotes are escaped; in the reverse order, the
                    ' backslash added in front of each quote would be doubled again.
                    ServiceFilter = ServiceFilter & " OR DisplayName='" & Replace(Replace(ServiceArray(1, TempCount), "\", "\\"), "'", "\'") & "'"
                ElseIf ServiceArray(0, TempCount) = "1" And HasTerm = 0 Then
                    ServiceFilter = ServiceFilter & " DisplayName ='" & Replace(Replace(ServiceArray(1, TempCount), "\", "\\"), "'", "\'") & "'"
                    HasTerm = 1
                Else
                End If
            Next
            CheckServiceStatus = checkService(ServiceFilter)

            ProcessNotificationEngine(CheckServiceStatus, "Check Service", ServiceCheckStatus, ServiceCheckChangedStatus)

            If CheckServiceStatus = "OK" Then
                ServiceCheckStatus = True
            Else

                ServiceCheckStatus = False
            End If
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckService\CheckStatus", ServiceCheckStatus)

        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try

    End Sub

    Private Sub SubmitCheckCPU()
        Dim CheckCPUStatus As String
        Try
            CheckCPUStatus = checkCPU(CPUCheckType, CPUThreshold)

            ProcessNotificationEngine(CheckCPUStatus, "Check CPU", CPUCheckStatus, CPUCheckChangedStatus)

            If CheckCPUStatus = "OK" Then
                CPUCheckStatus = True
            Else

                CPUCheckStatus = False
            End If
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCPU\CheckStatus", CPUCheckStatus)

        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try
    End Sub

    Private Sub SubmitCheckMemory()
        Dim CheckMemoryStatus As String
        Try
            CheckMemoryStatus = checkMemory(MemoryCheckType, MemoryThreshold)

            ProcessNotificationEngine(CheckMemoryStatus, "Check Memory", MemoryCheckStatus, MemoryCheckChangedStatus)

            If CheckMemoryStatus = "OK" Then
                MemoryCheckStatus = True
            Else

                MemoryCheckStatus = False
            End If
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckMemory\CheckStatus", MemoryCheckStatus)

        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on CheckEventThread, which ends once checkEvent returns or throws.
    ''' </summary>
    Private Sub SubmitCheckEvent()

        Try

            'Call the Event Check
            checkEvent(EventFilters, EventFiltersNumber)

        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try

    End Sub

    Private Sub SubmitCheckCustom1()
        Dim CheckCustom1Status As String
        Try
            CheckCustom1Status = checkCustom1(CustomCheck1FileName, "")

            ProcessNotificationEngine(CheckCustom1Status, "Check Custom1", CustomCheck1Status, CustomCheck1ChangedStatus)

            If CheckCustom1Status = "OK" Then
                CustomCheck1Status = True
            Else

                CustomCheck1Status = False
            End If
            WriteStringValue("HKLM\SOFTWARE\HealthMonitor\CheckCustom1\CheckStatus", CustomCheck1Status)
        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try
    End Sub


    Private Sub GetHostname()

        Dim objWmiService As Object
        Dim objWMIItems As Object
        Dim objWMIItem As Object

        ' The connection uses impersonation, so WMI is queried with the service account's
        ' identity.
        objWmiService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2")
        objWMIItems = objWmiService.ExecQuery("Select * from Win32_ComputerSystem")

        For Each objWMIItem In objWMIItems
            ' If the query returns several items, the last name read is kept.
            HostName = objWMIItem.name
        Next
    End Sub

    ''' <summary>
    ''' The service control manager only delivers custom command codes from 128 to 255; codes not
    ''' listed here are ignored.
    ''' </summary>
    Protected Overrides Sub OnCustomCommand(ByVal command As Integer)
        Try
            Select Case command
                Case 128
                    ' Commands other than 129 run the check directly on the control command's
                    ' thread, alongside any timer run that may be in progress.
                    SubmitCheckDisk()
                Case 129
                    ' Rather than running the check here, this rearms the timer so the check runs
                    ' from its Elapsed handler, which then restores the regular interval; a
                    ' disabled service check stays off.
                    If ServiceCheckEnabled Then
                        CheckServiceTimer.Stop()
                        CheckServiceTimer.Interval = 1
                        CheckServiceTimer.Start()
                    End If
                Case 130
                    SubmitCheckCPU()
                Case 131
                    SubmitCheckMemory()
                Case 132
                    SubmitCheckCustom1()
            End Select

        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try
    End Sub

End Class
