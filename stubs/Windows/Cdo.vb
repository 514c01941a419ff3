' Stand-in for the COM objects CDO.Configuration and CDO.Message (Collaboration Data Objects):
' a message sent through System.Net.Mail to the configured SMTP server.
<ProgId("CDO.Configuration")>
Public Class CdoConfiguration
    Public ReadOnly Property Fields As New CdoFields
End Class

' Configuration fields by name ("http://schemas.microsoft.com/cdo/configuration/smtpserver", ...).
Public Class CdoFields
    Private ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public Property Item(ByVal Name As String) As Object
        Get
            Return If(Values.ContainsKey(Name), Values(Name), Nothing)
        End Get
        Set(ByVal value As Object)
            Values(Name) = value
        End Set
    End Property

    Public Sub Update()
    End Sub

    Friend Function Setting(ByVal Name As String) As Object
        Return Item("http://schemas.microsoft.com/cdo/configuration/" & Name)
    End Function
End Class

<ProgId("CDO.Message")>
Public Class CdoMessage
    Public Property Configuration As CdoConfiguration = New CdoConfiguration
    Public Property [To] As String
    Public Property From As String
    Public Property Sender As String
    Public Property Subject As String
    Public Property HTMLBody As String

    ' Sends through the configured smtpserver (port smtpserverport, else 25), logging in when
    ' smtpauthenticate is 1; a failure raises.
    Public Sub Send()
        Dim fields As CdoFields = Configuration.Fields
        Using client As New SmtpClient(CStr(fields.Setting("smtpserver")), CInt(If(fields.Setting("smtpserverport"), 25)))
            If fields.Setting("smtpconnectiontimeout") IsNot Nothing Then client.Timeout = CInt(fields.Setting("smtpconnectiontimeout")) * 1000
            If CInt(If(fields.Setting("smtpauthenticate"), 0)) = 1 Then
                client.Credentials = New Net.NetworkCredential(CStr(fields.Setting("sendusername")), CStr(fields.Setting("sendpassword")))
            End If
            Dim message As New MailMessage
            ' From is the header as given ("Name" <address> or an address); without it, Sender.
            message.From = New MailAddress(If(String.IsNullOrEmpty(From), Sender, From))
            If Sender IsNot Nothing Then message.Sender = New MailAddress(Sender)
            message.To.Add([To])
            message.Subject = Subject
            message.Body = HTMLBody
            message.IsBodyHtml = True
            client.Send(message)
        End Using
    End Sub
End Class
