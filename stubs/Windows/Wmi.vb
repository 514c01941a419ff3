' Stand-in for WMI on machines without Windows. The VB runtime's GetObject cannot bind monikers
' here, so this GetObject, found before Microsoft.VisualBasic's by callers that reference this
' library, serves "winmgmts:" monikers and hands every other call on.
Public Module WmiMoniker

    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            If PathName.EndsWith(":StdRegProv", StringComparison.OrdinalIgnoreCase) Then Return New StdRegProv
            Return New SWbemServices
        End If
        Return Microsoft.VisualBasic.Interaction.GetObject(PathName, [Class])
    End Function

End Module

' Stand-in for a WMI namespace connection (SWbemServices): WQL "SELECT * FROM Class [WHERE ...]"
' over the classes below, built from this machine's real data.
Public Class SWbemServices

    Public Function InstancesOf(ByVal strClass As String) As Object
        Return ExecQuery("SELECT * FROM " & strClass)
    End Function

    ' Runs "SELECT * FROM Class" with an optional WHERE of "Prop = 'text'" or "Prop = number"
    ' terms joined by AND and OR (AND binds first); "\" escapes the next character in text.
    Public Function ExecQuery(ByVal strQuery As String) As Object
        Dim m As Match = Regex.Match(strQuery, "^\s*select\s+\*\s+from\s+(\w+)\s*(?:where(.*))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Throw New COMException("Invalid query", &H80041017)
        Dim items As New List(Of Object)
        For Each item As Object In Instances(m.Groups(1).Value)
            If Not m.Groups(2).Success OrElse Matches(item, m.Groups(2).Value) Then items.Add(item)
        Next
        Return items
    End Function

    ' Only "select * from __InstanceCreationEvent where TargetInstance isa 'Win32_NTLogEvent'":
    ' new entries of the event log (Mono's local event log here).
    Public Function ExecNotificationQuery(ByVal strQuery As String) As Object
        If Not Regex.IsMatch(strQuery, "__InstanceCreationEvent\s+where\s+TargetInstance\s+isa\s+'Win32_NTLogEvent'", RegexOptions.IgnoreCase) Then
            Throw New COMException("Invalid query", &H80041017)
        End If
        Return New SWbemEventSource
    End Function

    Private Shared Function Instances(ByVal className As String) As IEnumerable(Of Object)
        Select Case LCase(className)
            Case "win32_service" : Return Win32_Service.All()
            Case "win32_logicaldisk" : Return Win32_LogicalDisk.All()
            Case "win32_computersystem" : Return {New Win32_ComputerSystem With {.Name = Environment.MachineName}}
            Case "win32_operatingsystem" : Return {Win32_OperatingSystem.Now()}
            Case "win32_processor" : Return {Win32_Processor.Now()}
        End Select
        Throw New COMException("Invalid class", &H80041010)
    End Function

    Private Shared Function Matches(ByVal item As Object, ByVal where As String) As Boolean
        Dim term As New Regex("\G\s*(\w+)\s*=\s*(?:'((?:[^'\\]|\\.)*)'|(-?\d+(?:\.\d+)?))\s*(AND|OR|$)", RegexOptions.IgnoreCase)
        Dim pos As Integer = 0
        Dim groupTrue As Boolean = True
        Dim result As Boolean = False
        Do
            Dim m As Match = term.Match(where, pos)
            If Not m.Success Then Throw New COMException("Invalid query", &H80041017)
            Dim value As Object = CallByName(item, m.Groups(1).Value, CallType.Get)
            Dim equal As Boolean
            If m.Groups(2).Success Then
                equal = String.Equals(CStr(value), Regex.Replace(m.Groups(2).Value, "\\(.)", "$1"), StringComparison.OrdinalIgnoreCase)
            Else
                equal = value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso CDbl(value) = CDbl(Val(m.Groups(3).Value))
            End If
            groupTrue = groupTrue And equal
            pos = m.Index + m.Length
            If UCase(m.Groups(4).Value) <> "AND" Then
                result = result Or groupTrue
                groupTrue = True
            End If
            If m.Groups(4).Value = "" Then Return result
        Loop
    End Function

End Class

' Stand-in for WMI's Win32_Service: the services registered under
' HKLM\SYSTEM\CurrentControlSet\Services, Running while a process of the ImagePath's file runs.
Public Class Win32_Service
    Public Property Name As String
    Public Property DisplayName As String
    Public Property StartMode As String
    Public Property State As String
    Public Property PathName As String

    Friend Shared Function All() As IEnumerable(Of Object)
        Dim list As New List(Of Object)
        Using services As RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services")
            If services Is Nothing Then Return list
            Dim running As HashSet(Of String) = RunningImages()
            For Each name As String In services.GetSubKeyNames()
                Using key As RegistryKey = services.OpenSubKey(name)
                    Dim service As New Win32_Service
                    service.Name = name
                    service.DisplayName = CStr(key.GetValue("DisplayName", name))
                    Select Case CInt(key.GetValue("Start", 3))
                        Case 2 : service.StartMode = "Auto"
                        Case 3 : service.StartMode = "Manual"
                        Case 4 : service.StartMode = "Disabled"
                        Case Else : service.StartMode = "Unknown"
                    End Select
                    service.PathName = CStr(key.GetValue("ImagePath", ""))
                    service.State = If(running.Contains(ImageFile(service.PathName)), "Running", "Stopped")
                    list.Add(service)
                End Using
            Next
        End Using
        Return list
    End Function

    ' File name of an image path such as "C:\dir\svc.exe" -k or /usr/sbin/svc.
    Private Shared Function ImageFile(ByVal path As String) As String
        path = path.Trim()
        If path.StartsWith("""") Then path = path.Substring(1, Math.Max(path.IndexOf(""""c, 1) - 1, 0)) Else path = path.Split(" "c)(0)
        Return LCase(path.Substring(Math.Max(path.LastIndexOf("\"), path.LastIndexOf("/")) + 1))
    End Function

    ' File names of the programs running now: each process's command line words, so that
    ' "mono-service HealthMonitor.exe" counts as HealthMonitor.exe.
    Private Shared Function RunningImages() As HashSet(Of String)
        Dim images As New HashSet(Of String)
        For Each dir As String In Directory.GetDirectories("/proc")
            Try
                For Each word As String In File.ReadAllText(Path.Combine(dir, "cmdline")).Split(ChrW(0))
                    If word <> "" And Not word.StartsWith("-") Then images.Add(LCase(Path.GetFileName(word)))
                Next
            Catch ex As Exception
            End Try
        Next
        Return images
    End Function
End Class

' Stand-in for WMI's Win32_LogicalDisk: this machine's mounted drives.
Public Class Win32_LogicalDisk
    Public Property DeviceID As String
    Public Property DriveType As Integer
    Public Property FreeSpace As ULong
    Public Property Size As ULong
    Public Property FileSystem As String
    Public Property VolumeName As String

    Friend Shared Function All() As IEnumerable(Of Object)
        Dim list As New List(Of Object)
        For Each drive As DriveInfo In DriveInfo.GetDrives()
            Try
                Dim disk As New Win32_LogicalDisk
                disk.DeviceID = drive.Name
                Select Case drive.DriveType
                    Case IO.DriveType.Removable : disk.DriveType = 2
                    Case IO.DriveType.Fixed : disk.DriveType = 3
                    Case IO.DriveType.Network : disk.DriveType = 4
                    Case IO.DriveType.CDRom : disk.DriveType = 5
                    Case IO.DriveType.Ram : disk.DriveType = 6
                    Case IO.DriveType.NoRootDirectory : disk.DriveType = 1
                End Select
                disk.FreeSpace = CULng(drive.TotalFreeSpace)
                disk.Size = CULng(drive.TotalSize)
                disk.FileSystem = drive.DriveFormat
                disk.VolumeName = drive.VolumeLabel
                list.Add(disk)
            Catch ex As Exception
            End Try
        Next
        Return list
    End Function
End Class

' Stand-in for WMI's registry provider StdRegProv, over Mono's registry.
Public Class StdRegProv

    ' Value names of a key; sNames stays Nothing when the key is missing.
    Public Function EnumValues(ByVal hDefKey As Object, ByVal sSubKeyName As String, ByRef sNames As Object) As Integer
        Using key As RegistryKey = HiveKey(hDefKey).OpenSubKey(sSubKeyName)
            If key Is Nothing Then sNames = Nothing : Return 2
            ' As WMI does, a key without values gives no list (Null), not an empty one.
            sNames = key.GetValueNames()
            If sNames.Length = 0 Then sNames = Nothing
            Return 0
        End Using
    End Function

End Class
