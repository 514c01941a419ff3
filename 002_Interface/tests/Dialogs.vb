''' <summary>
''' Test helper: answers the modal windows (MsgBox, InputBox, file dialogs) that the program opens
''' while a test drives it, in order, and keeps what each one said.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private ReadOnly Answers As New Queue(Of String())
    Private WithEvents Timer As New System.Windows.Forms.Timer With {.Interval = 50}
    Public ReadOnly Seen As New List(Of String)

    ''' <param name="replies">Each: the button to press, then optionally the text to type first.</param>
    Public Sub New(ParamArray replies As String()())
        For Each reply As String() In replies
            Answers.Enqueue(reply)
        Next
        Timer.Start()
    End Sub

    Private Sub Respond(sender As Object, e As EventArgs) Handles Timer.Tick
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not window.Modal OrElse Not window.Visible Then Continue For
            Dim field = window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(window.Text & ": " & If(field Is Nothing, "", CStr(field.GetValue(window))))
            Dim reply As String() = If(Answers.Count > 0, Answers.Dequeue(), New String() {"Cancel"})
            Dim controls = All(window)
            If reply.Length > 1 Then controls.OfType(Of TextBox)().First().Text = reply(1)
            Dim button = controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = reply(0))
            If button IsNot Nothing Then button.PerformClick() Else window.Close()
        Next
    End Sub

    Private Shared Function All(parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each child As Control In parent.Controls
            list.Add(child)
            list.AddRange(All(child))
        Next
        Return list
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Timer.Dispose()
    End Sub

End Class
