''' <summary>
''' Registry helpers shared by the settings program and the service (compiled into both). Full
''' paths name a value as "HKLM\SOFTWARE\Key\ValueName"; key paths are under HKLM.
''' </summary>
Module RegistryHelpers

    'Key path and value name of a full path such as "HKLM\SOFTWARE\Key\ValueName"
    Private Sub SplitPath(ByVal FullPath As String, ByRef KeyPath As String, ByRef ValueName As String)
        Dim Path As String = FullPath.Substring(FullPath.IndexOf("\") + 1)
        KeyPath = Path.Substring(0, Path.LastIndexOf("\"))
        ValueName = Path.Substring(Path.LastIndexOf("\") + 1)
    End Sub

    'Write a value as text, creating its key when needed
    Public Function WriteStringValue(ByVal FullPath As String, ByVal Value As Object) As Boolean
        Try
            Dim KeyPath As String = "", ValueName As String = ""
            SplitPath(FullPath, KeyPath, ValueName)
            Using Key As RegistryKey = Registry.LocalMachine.CreateSubKey(KeyPath)
                Key.SetValue(ValueName, "" & CStr(Value), RegistryValueKind.String)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Number of values held by a key, 0 when it is missing
    Public Function CountSubKey(ByVal KeyPath As String) As Integer
        Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
            If Key Is Nothing Then Return 0
            Return Key.ValueCount
        End Using
    End Function

    Public Function ExistKey(ByVal KeyPath As String) As Boolean
        Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
            Return Key IsNot Nothing
        End Using
    End Function

    Public Function ExistValue(ByVal KeyPath As String, ByVal ValueName As String) As Boolean
        Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath)
            Return Key IsNot Nothing AndAlso Key.GetValue(ValueName) IsNot Nothing
        End Using
    End Function

    'Delete one value given by its full path
    Public Function deleteValue(ByVal FullPath As String) As Boolean
        Try
            Dim KeyPath As String = "", ValueName As String = ""
            SplitPath(FullPath, KeyPath, ValueName)
            Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
                If Key IsNot Nothing Then Key.DeleteValue(ValueName, False)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Delete every value of a key
    Public Function deleteValues(ByVal KeyPath As String) As Boolean
        Try
            Using Key As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
                For Each Name As String In Key.GetValueNames()
                    Key.DeleteValue(Name)
                Next
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
