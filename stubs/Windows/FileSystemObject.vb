' Stand-in for the COM object Scripting.FileSystemObject (Windows Script Runtime): text files
' opened for reading, writing or appending.
<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ' IOMode 1 = ForReading, 2 = ForWriting, 8 = ForAppending; Create makes a missing file.
    Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As Integer = 1, Optional ByVal Create As Boolean = False) As TextStream
        If Not Create AndAlso Not File.Exists(FileName) Then Throw New FileNotFoundException("File not found", FileName)
        Select Case IOMode
            Case 1 : Return New TextStream(New StreamReader(FileName))
            Case 2 : Return New TextStream(New StreamWriter(FileName, False))
            Case Else : Return New TextStream(New StreamWriter(FileName, True))
        End Select
    End Function

End Class

' Stand-in for the Scripting.TextStream that OpenTextFile returns.
Public Class TextStream
    Private ReadOnly Reader As StreamReader
    Private ReadOnly Writer As StreamWriter

    Friend Sub New(ByVal reader As StreamReader)
        Me.Reader = reader
    End Sub

    Friend Sub New(ByVal writer As StreamWriter)
        Me.Writer = writer
    End Sub

    Public Sub WriteLine(Optional ByVal Text As String = "")
        Writer.Write(Text & vbCrLf)
    End Sub

    Public Function ReadAll() As String
        Return Reader.ReadToEnd()
    End Function

    Public Sub Close()
        If Reader IsNot Nothing Then Reader.Close()
        If Writer IsNot Nothing Then Writer.Close()
    End Sub
End Class
