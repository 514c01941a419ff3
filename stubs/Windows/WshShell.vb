' Stand-in for the COM object WScript.Shell (Windows Script Host): RegRead and RegWrite over the
' registry (Mono's own registry here).
<ProgId("WScript.Shell")>
Public Class WshShell

    ' Reads a value; a path ending in "\" reads the key's default value. A missing key or value
    ' raises, as on Windows.
    Public Function RegRead(ByVal Name As String) As Object
        Dim rest As String = ""
        Dim root As RegistryKey = RootKey(Name, rest)
        Dim i As Integer = rest.LastIndexOf("\")
        Using key As RegistryKey = root.OpenSubKey(If(i < 0, "", rest.Substring(0, i)))
            Dim value As Object = If(key Is Nothing, Nothing, key.GetValue(rest.Substring(i + 1)))
            If value Is Nothing Then Throw New ArgumentException("Unable to open registry key """ & Name & """ for reading.")
            Return value
        End Using
    End Function

    ' Writes a value as REG_SZ (the default) or REG_DWORD, creating the key when needed.
    Public Sub RegWrite(ByVal Name As String, ByVal Value As Object, Optional ByVal Type As String = "REG_SZ")
        Dim rest As String = ""
        Dim root As RegistryKey = RootKey(Name, rest)
        Dim i As Integer = rest.LastIndexOf("\")
        Using key As RegistryKey = root.CreateSubKey(rest.Substring(0, Math.Max(i, 0)))
            If UCase(Type) = "REG_DWORD" Then
                key.SetValue(rest.Substring(i + 1), CInt(Value), RegistryValueKind.DWord)
            Else
                key.SetValue(rest.Substring(i + 1), CStr(Value), RegistryValueKind.String)
            End If
        End Using
    End Sub

End Class
