Imports System.ServiceProcess
Imports GsmLink.Comm
Imports GsmLink

Module Notifications

    ' NOTIFICATIONS
    Public Function SendNotification(ByVal Subject, ByVal MessageString, ByVal Priority)

        ' Each enabled channel runs in turn and catches its own errors, so one channel failing
        ' does not stop the later ones.
        If Parameters.NotificationMailEnabled Then EMailNotification(Subject, MessageString, Priority)

        If Parameters.NotificationLogFileEnabled Then TextFileNotification(Subject, MessageString, Priority)

        If Parameters.NotificationNETSENDEnabled Then NETSENDNotification(Subject, MessageString, Priority)

        If Parameters.NotificationSMSEnabled Then SMSNotification(Subject, MessageString, Priority)

        If Parameters.NotificationScriptEnabled Then ScriptNotification(Subject, MessageString, Priority)

    End Function

    ''' <summary>
    ''' LastNotification is ByRef so the caller keeps the time of the last alert between runs; only
    ''' rule 3 reads or changes it.
    ''' </summary>
    Public Sub ProcessNotificationEngine(ByVal Result As String, ByVal CheckName As String, ByVal PreviousStatus As Boolean, ByRef LastNotification As Date)
        Dim SendMailFlag As Boolean
        Dim TimeOut As Integer

        Try

            SendMailFlag = False
            ' Cases
            '-------
            If (Result = "OK") Then
                ' Condition 5
                If (PreviousStatus = False) Then      ' Check OK and no error occured before => Send NO mail ever
                    ' If Notification rule differs than 1 then a recovery notification will have to be sent
                    If Parameters.NotificationRule <> 1 Then SendMailFlag = True
                End If

            Else ' Check ERROR

                ' On an error, rules other than 1, 2 and 3 never send anything.
                Select Case Parameters.NotificationRule

                    ' Condition 1
                    '------------
                    Case "1"                      ' Check Error => Always send a mail
                        SendMailFlag = True

                    ' Condition 2
                    '------------
                    Case "2"                      ' Check error and previous error => Send a mail
                        If PreviousStatus = True Then SendMailFlag = True

                    ' Condition 3
                    ' Define a timeout
                    '-------------------
                    Case "3"                      ' Check error and previous error but timeout not reached => do NO MAil
                        If PreviousStatus = True Then
                            ' Check TimeOut
                            ' Now, set the last notification to the current time since a Notification will be sent (or not, depending on the TimeOut value)
                            LastNotification = Now()
                            SendMailFlag = True

                        Else
                            ' no error previously, it's a new error
                            TimeOut = CInt(Left(Parameters.NotificationTimeOut, Len(Parameters.NotificationTimeOut) - Len(" hour")))
                            ' DateDiff with "h" counts hour boundaries crossed, not whole hours
                            ' elapsed: 10:59 to 11:01 counts as 1. A TimeOut of 0 always sends.
                            If DateDiff("h", LastNotification, Now) >= TimeOut Then
                                SendMailFlag = True
                                LastNotification = Now
                            End If
                        End If

                End Select
            End If

            ' Send mail if the condition is fullfilled
            ' -----------------------------------------
            If SendMailFlag Then ' Send mail
                ' The check name becomes the subject and the result text the body, always at
                ' "High" priority.
                SendNotification(CheckName, Result, "High")
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so a failed notification never stops the
            ' monitoring caller.
            TextFileLogging(Now & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Every entry uses event ID 1111; any priority other than "High" or "Medium" is written as
    ''' Information.
    ''' </summary>
    Public Function EventLogNotification(ByVal MessageString, ByVal Priority)

        ' Log to Windows services
        Select Case Priority

            Case "High"
                EventLog.WriteEntry("HealthMonitor", MessageString, EventLogEntryType.Error, 1111)
            Case "Medium"
                EventLog.WriteEntry("HealthMonitor", MessageString, EventLogEntryType.Warning, 1111)
            Case Else
                EventLog.WriteEntry("HealthMonitor", MessageString, EventLogEntryType.Information, 1111)
        End Select

    End Function

    Function TextFileNotification(ByVal Subject, ByVal MessageString, ByVal Priority)

        'Insert in text file
        Try
            Dim objFSO
            Dim objFile
            objFSO = CreateObject("Scripting.FileSystemObject")
            ' Mode 8 appends, and True creates the file if it is missing.
            objFile = objFSO.OpenTextFile(Parameters.NotificationLogFile, 8, True)

            objFile.writeline(Parameters.HostName & " - " & Subject & " - " & "Priority: " & Priority)
            objFile.writeline(MessageString)
            objFile.writeline("__________________________________________________________________________")
            objFile.Close()
        Catch ex As Exception
            MessageString = ex.Message & vbCrLf & "-----------------" & vbCrLf & ex.ToString
            EventLogNotification(MessageString, "High")
        End Try

    End Function

    Function EMailNotification(ByVal Subject, ByVal MessageString, ByVal Priority)
        ' HTML Body of the mail

        MessageString = "<html><p align='center'><font face='tahoma' size='2'>" & MessageString.replace(vbCrLf, "<br>") & "<br><br><br><br><i>Visit&nbsp;<a href='http://www.project.example'>http://www.project.example</a></i></font></p></html>"

        ' Send HTML E-Mail using CDO
        Try
            Dim CDOMessage
            Dim CDOConf
            Dim CDOFields
            CDOMessage = CreateObject("CDO.Message")
            CDOConf = CreateObject("CDO.Configuration")

            CDOFields = CDOConf.Fields

            'NTLM 
            If Parameters.NotificationSMTPAuthenticated Then
                ' Value 1 selects basic authentication with the username and password set below.
                CDOFields("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = 1
                CDOFields("http://schemas.microsoft.com/cdo/configuration/SendUserName") = Parameters.NotificationSMTPUsername
                CDOFields("http://schemas.microsoft.com/cdo/configuration/SendPassword") = Parameters.NotificationSMTPPassword
            End If

            ' Value 2 sends through the SMTP server over the network, not a local pickup folder.
            CDOFields("http://schemas.microsoft.com/cdo/configuration/sendusing") = 2
            CDOFields("http://schemas.microsoft.com/cdo/configuration/smtpserver") = Parameters.NotificationSMTP
            ' Timeout in seconds.
            CDOFields("http://schemas.microsoft.com/cdo/configuration/smtpConnectionTimeout") = 15

            ' Fields must be committed before the configuration is attached to the message.
            CDOFields.Update()
            With CDOMessage
                .Configuration = CDOConf
                .To = Parameters.NotificationReceiver
                ' From carries the display name with the address, and Sender the address.
                .From = """" & Parameters.NotificationSenderName & """ <" & Parameters.NotificationSender & ">"
                .Sender = Parameters.NotificationSender
                .Subject = "HealthMonitor - " & Subject & " on " & Parameters.HostName
                .HTMLBody = MessageString
                .Send()
            End With
        Catch ex As Exception
            TextFileLogging(Now & vbCrLf & "Failed to send mail" & vbCrLf & ex.Message)
            EventLogNotification("Failed to send mail" & vbCrLf & MessageString, "High")
        End Try

    End Function

    Function NETSENDNotification(ByVal Subject, ByVal MessageString, ByVal Priority)

        Try
            ' Only "OK" or "Error" is ever sent, never the full result text.
            If MessageString <> "OK" Then
                MessageString = "Error"
            End If

            'net send mustnot come from service
            Shell("net send " & Parameters.NotificationNETSENDReceiver & " """ & Replace(CStr(Subject), """", "") & ": " & MessageString & """", AppWinStyle.Hide)

        Catch ex As Exception
            TextFileLogging(Now & vbCrLf & "Failed to NET SEND message" & vbCrLf & ex.Message)
            EventLogNotification("Failed to NET SEND message" & vbCrLf & MessageString, "High")
        End Try

    End Function

    Function SMSNotification(ByVal Subject As String, ByVal MessageString As String, ByVal Priority As String)
        Try

            If MessageString <> "OK" Then
                MessageString = "Error"
            End If

            ' A new device is opened on the configured COM port for every message; it sends at once and
            ' is stopped, which closes the port for the next message.
            Dim oGsmDev As New GsmLink.GsmDevice("test", CommDriverFactory.GetCommDriver(Parameters.NotificationSMSComPort))
            oGsmDev.Start()
            Dim oSms As New GsmLink.SmsMessage(Parameters.NotificationSMSReceiver, MessageString)
            oGsmDev.SendMessage(oSms, False)
            oGsmDev.Stop()

        Catch ex As Exception
            TextFileLogging(Now & vbCrLf & "Failed to send SMS" & vbCrLf & ex.Message)
            EventLogNotification("Failed to send SMS" & vbCrLf & MessageString, "High")
        End Try
    End Function

    Function ScriptNotification(ByVal Subject, ByVal MessageString, ByVal Priority)
        Dim ScriptPath

        ScriptPath = Parameters.NotificationScriptPath


        Try

            If MessageString <> "OK" Then
                MessageString = "Error"
            End If

            'We will start the file with arguments
            'Instead of starting it directly so we
            'get a process object in return...
            Dim objProcess As New Process()
            Dim strArguments As String

            'Set the arguments to pass to your script 
            strArguments = Parameters.NotificationScriptArguments

            ' %S and %M are the placeholders. With arguments "%S %M", subject "Disk C" and an
            ' error, the script gets "Disk C Error" as one quoted argument.
            strArguments = strArguments.Replace("%S", Replace(CStr(Subject), """", ""))
            strArguments = strArguments.Replace("%M", MessageString)

            'Add the FileName to start to the process object
            objProcess.StartInfo.FileName = ScriptPath

            'Add the Arguments to pass to your script to the process object
            objProcess.StartInfo.Arguments = """" & strArguments & """"

            'Start the process
            objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objProcess.StartInfo.CreateNoWindow = True
            objProcess.Start()

            'Wait 1 seconds (1000 milliseconds) for the process to exit....
            objProcess.WaitForExit(1000)
            'Process still running? Then lets kill it!
            If Not objProcess.HasExited Then
                objProcess.Kill()
            End If
            objProcess.Dispose()
        Catch ex As Exception
            TextFileLogging(Now & vbCrLf & "Failed to notify with script" & vbCrLf & ScriptPath & vbCrLf & ex.Message)
            EventLogNotification("Failed to notify with script" & vbCrLf & ScriptPath & vbCrLf & MessageString, "High")
        End Try

    End Function

    Function TextFileLogging(ByVal MessageString) ' Used for critical errors logging
        'Insert in text file
        Try
            Dim objFSO
            Dim objFile
            objFSO = CreateObject("Scripting.FileSystemObject")
            ' log.txt sits in the service's base folder. It is the fallback log for every other
            ' channel, and only the event log is left when it fails.
            objFile = objFSO.OpenTextFile(AppDomain.CurrentDomain.BaseDirectory & "\log.txt", 8, True)
            objFile.writeline(MessageString)
            objFile.Close()
        Catch ex As Exception
            MessageString = ex.Message & vbCrLf & "-----------------" & vbCrLf & ex.ToString
            EventLogNotification(MessageString, "High")
        End Try

    End Function

End Module
