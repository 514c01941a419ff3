' Stand-in helper for the Windows registry paths ("HKLM\SOFTWARE\Key\Value") that the COM and WMI
' stand-ins take; the data lives in Mono's own registry.
Friend Module RegistryPath

    ' Root key of a path such as "HKLM\SOFTWARE\Key"; rest is what follows the root.
    Function RootKey(ByVal path As String, ByRef rest As String) As RegistryKey
        Dim i As Integer = path.IndexOf("\")
        rest = If(i < 0, "", path.Substring(i + 1))
        Select Case UCase(If(i < 0, path, path.Substring(0, i)))
            Case "HKLM", "HKEY_LOCAL_MACHINE" : Return Registry.LocalMachine
            Case "HKCU", "HKEY_CURRENT_USER" : Return Registry.CurrentUser
            Case "HKCR", "HKEY_CLASSES_ROOT" : Return Registry.ClassesRoot
            Case "HKU", "HKEY_USERS" : Return Registry.Users
        End Select
        Throw New ArgumentException("Invalid root in registry key """ & path & """.")
    End Function

    ' Root key for a WMI StdRegProv hive number such as &H80000002.
    Function HiveKey(ByVal hive As Object) As RegistryKey
        Select Case CLng(hive) And &HFFFFFFFFL
            Case &H80000000L : Return Registry.ClassesRoot
            Case &H80000001L : Return Registry.CurrentUser
            Case &H80000003L : Return Registry.Users
        End Select
        Return Registry.LocalMachine
    End Function

End Module
