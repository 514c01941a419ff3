' Stand-in for the COM object Scripting.FileSystemObject (Windows Script Runtime): text files
' opened for writing or appending.
<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ' IOMode 2 = ForWriting, 8 = ForAppending; Create makes a missing file.
    Public Function OpenTextFile(ByVal FileName As String, ByVal IOMode As Integer, Optional ByVal Create As Boolean = False) As TextStream
        If Not Create AndAlso Not File.Exists(FileName) Then Throw New FileNotFoundException("File not found", FileName)
        SyncLock TextStream.Writing
            File.AppendAllText(FileName, "")
        End SyncLock
        Return New TextStream(FileName, IOMode = 8)
    End Function

End Class

' Stand-in for the Scripting.TextStream that OpenTextFile returns. What is written goes to the file
' in one piece on Close, so the checks' threads writing at the same time do not overwrite each other
' (nor, opening it at the same time, find it in use).
Public Class TextStream
    Friend Shared ReadOnly Writing As New Object
    Private ReadOnly FileName As String
    Private ReadOnly Appending As Boolean
    Private ReadOnly Text As New Text.StringBuilder

    Friend Sub New(ByVal fileName As String, ByVal appending As Boolean)
        Me.FileName = fileName
        Me.Appending = appending
    End Sub

    Public Sub WriteLine(Optional ByVal Line As String = "")
        Text.Append(Line & vbCrLf)
    End Sub

    Public Sub Close()
        SyncLock Writing
            If Appending Then File.AppendAllText(FileName, Text.ToString()) Else File.WriteAllText(FileName, Text.ToString())
        End SyncLock
    End Sub
End Class
