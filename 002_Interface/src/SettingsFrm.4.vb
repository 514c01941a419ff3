' Drives the settings window: it fills the controls from Parameters when the form loads, runs test
' actions for each notification channel and for the SQL logger, and validates the controls back
' into Parameters. The form-level device field is shared by the phone test, the SMS test, the
' SendMessageSucceeded handler and the Closed handler. Each of these either replaces the instance
' a previous step left or stops it. A successful phone test enables Button3, the SMS test button.
' On close, if Parameters still reports that defaults were loaded, the service start type is
' written as disabled before the form disposes itself.
Imports GsmLink
Imports System.IO

Partial Public Class SettingsFrm
    Inherits System.Windows.Forms.Form

    Private Sub TestNETSendNotification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            ' Trim makes a receiver of only spaces count as empty, so no command is launched for
            ' it.
            If Trim(TextBox4.Text) = "" Then
                MsgBox("No receiver set")
                Exit Sub
            End If

            Dim TestMessage As String = "Healthmonitor NET SEND Notification Test Completed Succesful !"
            ' Double quotes are stripped from the receiver so that it stays one quoted argument.
            ' Shell returns as soon as the process is launched, so only a launch failure reaches
            ' the Catch. A delivery failure inside net send is never reported here.
            Shell("net send """ & Replace(TextBox4.Text, """", "") & """ """ & TestMessage & """", AppWinStyle.Hide)
        Catch ex As Exception
            MsgBox("Failed to send message" & vbCrLf & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        End Try
    End Sub

    Private Sub TestPhone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestPhone.Click
        Try
            ' The COM port text is passed unchanged to the driver factory, so only a blank value
            ' is rejected here. A wrong port name surfaces as an exception from the factory or
            ' from Start.
            If Trim(SMSNotificationComPort.Text) = "" Then
                MsgBox("No valid Com Port")
                Exit Sub
            End If

            ' The device field is declared WithEvents, since msgsent handles
            ' device.SendMessageSucceeded. Assigning a new GsmDevice moves that subscription
            ' to the new instance. A device an earlier test left started is stopped first.
            If device IsNot Nothing Then device.Stop()
            device = New GsmDevice("test", Comm.CommDriverFactory.GetCommDriver(SMSNotificationComPort.Text))
            device.Start()
            ' Details are read and Button3 is enabled only when Start actually left the device
            ' started. If the device is not started, the handler ends without any message.
            If device.IsStarted = True Then
                Dim informations As String = "Manufacturer: " & device.Manufacturer & vbCrLf
                informations &= "Model: " & device.Model & vbCrLf
                informations &= "Serial N.: " & device.SerialNumber & vbCrLf
                MsgBox(informations, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
                Me.Button3.Enabled = True
                ' After the details are shown the device is stopped, and the field keeps the
                ' stopped instance until the next test replaces it.
                device.Stop()
            End If
        Catch ex As Exception
            MsgBox("Failed to test phone" & vbCrLf & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        End Try
    End Sub

    Private Sub TestSMSNotification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            If Trim(SMSNotificationReceiver.Text) = "" Then
                MsgBox("No receiver set")
                Exit Sub
            End If

            Dim TestMessage As String = "Healthmonitor SMS Notification Test Completed Succesful !"
            ' The device is rebuilt from the current port text on every SMS test rather than
            ' reusing the phone test's instance. A change to the port field therefore takes effect
            ' without another phone test.
            If device IsNot Nothing Then device.Stop()
            device = New GsmDevice("test", Comm.CommDriverFactory.GetCommDriver(SMSNotificationComPort.Text))
            device.Start()
            Dim message As New SmsMessage(SMSNotificationReceiver.Text, TestMessage)
            ' The device is left started after sending. Success is reported through the
            ' SendMessageSucceeded event handled by msgsent, and the device is stopped by the next
            ' test or by the Closed handler.
            device.SendMessage(message)
        Catch ex As Exception
            MsgBox("Failed to send SMS" & vbCrLf & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        End Try
    End Sub

    ''' <summary>
    ''' This is bound through the WithEvents device field, so it fires for whichever GsmDevice
    ''' instance the field currently holds. No handler for a failed send appears here, so a send
    ''' that fails without an exception shows nothing.
    ''' </summary>
    Private Sub msgsent(ByVal sender As Object, ByVal e As GsmLink.SendMessageResultEventArgs) Handles device.SendMessageSucceeded
        MsgBox("Healthmonitor SMS Notification Test Completed Succesful !")
    End Sub

    Private Sub TestScriptNotification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestScriptNotification.Click

        Try
            If Trim(ScriptNotificationPath.Text) = "" Then
                MsgBox("No script path set")
                Exit Sub
            End If

            Dim objProcess As New Process
            Dim ScriptSubject As String
            Dim ScriptMessage As String
            Dim ScriptPath As String
            Dim ScriptArguments As String

            ScriptSubject = "Script Notification Test"
            ScriptMessage = "Test Completed Succesful !"
            ScriptPath = ScriptNotificationPath.Text
            ScriptArguments = ScriptNotificationArguments.Text
            ' %S and %M are placeholders for subject and message. Example: arguments "-s %S -m %M"
            ' become "-s Script Notification Test -m Test Completed Succesful !".
            ScriptArguments = ScriptArguments.Replace("%S", ScriptSubject)
            ScriptArguments = ScriptArguments.Replace("%M", ScriptMessage)

            objProcess.StartInfo.FileName = ScriptPath
            ' The whole argument string is wrapped in one pair of double quotes, so the script
            ' receives it as a single argument unless the text itself contains quotes.
            objProcess.StartInfo.Arguments = Chr(34) & ScriptArguments & Chr(34)
            objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            objProcess.StartInfo.CreateNoWindow = True
            objProcess.Start()
            ' The script gets at most one second. If it is still running after that, it is killed,
            ' so a hanging script cannot leave a hidden process behind from a test.
            objProcess.WaitForExit(1000)
            If Not objProcess.HasExited Then
                objProcess.Kill()
            End If

        Catch ex As Exception
            MsgBox("Failed to notify with script" & vbCrLf & ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        End Try

    End Sub

    Private Sub RadioButton45_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton45.CheckedChanged
        ' ComboBox1 holds the notification timeout, which only rule 3 ("status false every N
        ' hours") uses. It is editable only while RadioButton45 is checked. Because the Load
        ' handler checks RadioButton45 for rule 3 and for any unknown rule, this handler also runs
        ' during loading.
        Me.ComboBox1.Enabled = RadioButton45.Checked
    End Sub

    Private Sub ButtonTestConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTestConnect.Click
        Dim MyLogger As New DBLogging.MSSQLLogging
        Dim TestResult As String
        MyLogger.SQLServerName = Me.TextBoxSqlServerName.Text
        MyLogger.Database = Me.TextBoxDBName.Text
        MyLogger.Login = Me.TextBoxSqlLoginAccount.Text
        MyLogger.Password = Me.TextBoxSqlLoginPassword.Text
        ' TestConnection reports by string rather than by exception. Only the three strings tested
        ' below produce a message, and any other result closes the test silently.
        TestResult = MyLogger.TestConnection
        If TestResult = "OK" Then
            MsgBox("SQL Server Connection Test Completed Succesful !", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        ElseIf TestResult = "Missing parameters" Then
            MsgBox("SQL Server Connection Test Failed !" & vbCrLf & "Missing parameters", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        ElseIf TestResult = "Connection failed" Then
            ' On a failed connection the detail comes from the logger's ErrorLog rather than from
            ' the returned string.
            MsgBox("SQL Server Connection Test Failed !" & vbCrLf & MyLogger.ErrorLog, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
        End If
    End Sub

    Private Sub SettingsFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim services As Object
            Dim serviceNode As TreeNode

            ' The two label texts are set in code at load time, so editing them in the designer
            ' has no effect.
            Me.Label15.Text = "All the checks are scheduled with the specific parameters, every time a check hit a threshold, " & _
            "the check status value change to false." & vbCrLf & vbCrLf & _
            "The notification event can be generated in 3 different ways:" & vbCrLf & _
            "1) every time a check hit the threshold" & vbCrLf & _
            "2) every time the status change" & vbCrLf & _
            "3) every time the status change or if the status is false every N hours (it can be useful to reduce 'spam' notification)"

            Me.Label8.Text = "This interface allow you to: " & vbCrLf & vbCrLf & _
            "- enable/disable every check" & vbCrLf & _
            "- configure every check parameter" & vbCrLf & _
            "- configure check schedulation" & vbCrLf & _
            "- enable/disable notification" & vbCrLf & _
            "- change notification parameters" & vbCrLf & vbCrLf & vbCrLf & _
            "If you enable the following check, the interface will start inconified every time a user logon"

            Dim filtercount As Integer
            Dim childNode, IDNode, SourceNode, CategoryNode, TypeNode, MessageNode As System.Windows.Forms.TreeNode

            Me.TxtFrom.Text = Parameters.NotificationSender
            Me.TxtFromName.Text = Parameters.NotificationSenderName
            Me.TxtTo.Text = Parameters.NotificationReceiver
            Me.TxtSMTPServer.Text = Parameters.NotificationSMTP
            Me.SMTPAuthentication.Checked = Parameters.NotificationSMTPAuthenticated
            Me.SMTPUsername.Text = Parameters.NotificationSMTPUsername
            Me.SMTPPassword.Text = Parameters.NotificationSMTPPassword
            Me.EMailNotificationEnabled.Checked = Parameters.NotificationMailEnabled
            Me.LogFileNotification.Text = Parameters.NotificationLogFile
            Me.LogFileNotificationEnabled.Checked = Parameters.NotificationLogFileEnabled
            Me.NETSENDNotificationEnabled.Checked = Parameters.NotificationNETSENDEnabled
            Me.TextBox4.Text = Parameters.NotificationNETSENDReceiver
            Me.SMSNotificationReceiver.Text = Parameters.NotificationSMSReceiver
            Me.SMSNotificationComPort.Text = Parameters.NotificationSMSComPort
            Me.SMSNotificationEnabled.Checked = Parameters.NotificationSMSEnabled
            Me.ScriptNotificationPath.Text = Parameters.NotificationScriptPath
            Me.ScriptNotificationArguments.Text = Parameters.NotificationScriptArguments
            Me.ScriptNotificationEnabled.Checked = Parameters.NotificationScriptEnabled

            ' NotificationRule is compared as text. "3" and any unrecognised value both select
            ' RadioButton45, so a missing rule behaves as rule 3.
            Select Case Parameters.NotificationRule
                Case "1"
                    Me.RadioButton43.Checked = True
                Case "2"
                    Me.RadioButton44.Checked = True
                Case "3"
                    Me.RadioButton45.Checked = True
                Case Else
                    Me.RadioButton45.Checked = True
            End Select

            Me.ComboBox1.Text = Parameters.NotificationTimeOut
            Me.TextBoxSqlServerName.Text = Parameters.MSSQLServerName
            Me.TextBoxDBName.Text = Parameters.MSSQLDBName
            Me.TextBoxSqlLoginAccount.Text = Parameters.MSSQLLogin
            Me.TextBoxSqlLoginPassword.Text = Parameters.MSSQLPassword
            Me.CheckBoxSqlEnabled.Checked = Parameters.MSSQLEnabled
            Me.SaveFileDialog1.InitialDirectory = System.Windows.Forms.Application.StartupPath

            Me.StartUPInterface.Checked = Parameters.RunOnStartup
            Me.CheckBox1.Checked = Parameters.CheckUpdateOnStartup

            ' Any DiskCheckType other than "Percentage" is shown as the Mb mode, and the unit
            ' label follows the chosen mode.
            If Parameters.DiskCheckType = "Percentage" Then
                Me.RadioButton1.Checked = True
                Me.Label4.Text = "%"
            Else
                Me.RadioButton2.Checked = True
                Me.Label4.Text = "Mb"
            End If
            Me.CheckDiskValue.Text = Parameters.DiskThreshold
            ' The six preset values each check their own radio button. Any other value checks
            ' RadioButton10, and the raw value still appears in CheckDiskTime. Example: 900 checks
            ' RadioButton10 and shows "900".
            Select Case Parameters.DiskCheckTime
                Case 600
                    Me.RadioButton16.Checked = True
                Case 1800
                    Me.RadioButton15.Checked = True
                Case 3600
                    Me.RadioButton14.Checked = True
                Case 7200
                    Me.RadioButton11.Checked = True
                Case 21600
                    Me.RadioButton12.Checked = True
                Case 86400
                    Me.RadioButton13.Checked = True
                Case Else
                    Me.RadioButton10.Checked = True
            End Select
            Me.CheckDiskTime.Text = CStr(Parameters.DiskCheckTime)
            Me.CheckDiskEnabled.Checked = Parameters.DiskCheckEnabled

            ' A new ContextMenu is created on each load and assigned to TreeView2 through the
            ' form's cntMenuEvent field.
            cntMenuEvent = New ContextMenu
            Me.TreeView2.ContextMenu = cntMenuEvent
            Me.TreeView2.Nodes.Clear()

            ' The five category roots are always created, in this fixed order, even when no filter
            ' belongs to them.
            IDNode = New TreeNode("Event ID")
            Me.TreeView2.Nodes.Add(IDNode)
            SourceNode = New TreeNode("Event Source")
            Me.TreeView2.Nodes.Add(SourceNode)
            CategoryNode = New TreeNode("Event Category")
            Me.TreeView2.Nodes.Add(CategoryNode)
            TypeNode = New TreeNode("Event Type")
            Me.TreeView2.Nodes.Add(TypeNode)
            MessageNode = New TreeNode("Event Message")
            Me.TreeView2.Nodes.Add(MessageNode)

            filtercount = Parameters.EventFiltersNumber
            ' The loop counts down, so indices run from EventFiltersNumber-1 to 0 and each
            ' category lists its filters in reverse stored order. Example: EventFiltersNumber 3
            ' reads entries 2, 1 and 0. Row 0 holds the filter text and row 1 holds a two-letter
            ' category code.
            Do While filtercount > 0
                filtercount -= 1
                childNode = New TreeNode(Parameters.EventFilters(0, filtercount))
                ' A code other than ID, SO, CA, TY or ME matches no case, so that filter is
                ' dropped from the tree.
                Select Case Parameters.EventFilters(1, filtercount)
                    Case "ID"
                        IDNode.Nodes.Add(childNode)
                    Case "SO"
                        SourceNode.Nodes.Add(childNode)
                    Case "CA"
                        CategoryNode.Nodes.Add(childNode)
                    Case "TY"
                        TypeNode.Nodes.Add(childNode)
                    Case "ME"
                        MessageNode.Nodes.Add(childNode)
                End Select
            Loop

            ' Only the exact text "Exclusion" selects RadioButton47. Anything else, including an
            ' empty value, selects RadioButton46.
            If Parameters.EventFilterLogic = "Exclusion" Then
                Me.RadioButton47.Checked = True
            Else
                Me.RadioButton46.Checked = True
            End If

            Me.CheckEventEnabled.Checked = Parameters.EventCheckEnabled

            Me.TreeView1.Nodes.Clear()
            services = GetObject("winmgmts:\\.").InstancesOf("Win32_Service")
            ' The bound is inclusive, so indices run from 0 through NumOfService. In ServiceArray,
            ' row 0 holds "1" for a checked service and row 1 holds the name shown as the node
            ' text.
            For index As Integer = 0 To Parameters.NumOfService
                serviceNode = New TreeNode(Parameters.ServiceArray(1, index))
                If Parameters.ServiceArray(0, index) = "1" Then
                    serviceNode.Checked = True
                End If
                Me.TreeView1.Nodes.Add(serviceNode)
            Next

            Select Case Parameters.ServiceCheckTime
                Case 600
                    Me.RadioButton17.Checked = True
                Case 1800
                    Me.RadioButton18.Checked = True
                Case 3600
                    Me.RadioButton19.Checked = True
                Case 7200
                    Me.RadioButton20.Checked = True
                Case 21600
                    Me.RadioButton21.Checked = True
                Case 86400
                    Me.RadioButton22.Checked = True
                Case Else
                    Me.RadioButton23.Checked = True
            End Select
            Me.CheckServiceTime.Text = CStr(Parameters.ServiceCheckTime)
            Me.CheckServiceEnabled.Checked = Parameters.ServiceCheckEnabled

            ' A threshold equal to its type's default value is replaced by 90 and written back to
            ' Parameters before the trackbar is set. Setting TrackBar1.Value outside its
            ' Minimum–Maximum range throws, and the outer Catch then ends the application.
            If Parameters.CPUThreshold = Nothing Then Parameters.CPUThreshold = 90
            Me.CheckCPUValue.Text = Parameters.CPUThreshold
            Me.TrackBar1.Value = Parameters.CPUThreshold

            ' A CPUCheckType other than the three names leaves all three radio buttons unchecked.
            Select Case Parameters.CPUCheckType
                Case "Simple"
                    Me.RadioButton31.Checked = True
                Case "Medium"
                    Me.RadioButton32.Checked = True
                Case "Accurate"
                    Me.RadioButton33.Checked = True
            End Select

            Select Case Parameters.CPUCheckTime
                Case 600
                    Me.RadioButton24.Checked = True
                Case 1800
                    Me.RadioButton25.Checked = True
                Case 3600
                    Me.RadioButton26.Checked = True
                Case 7200
                    Me.RadioButton27.Checked = True
                Case 21600
                    Me.RadioButton28.Checked = True
                Case 86400
                    Me.RadioButton29.Checked = True
                Case Else
                    Me.RadioButton30.Checked = True
            End Select
            Me.CheckCPUTime.Text = CStr(Parameters.CPUCheckTime)
            Me.CheckCPUEnabled.Checked = Parameters.CPUCheckEnabled

            ' As with disk, any MemoryCheckType other than "Percentage" is shown as Mb.
            If Parameters.MemoryCheckType = "Percentage" Then
                Me.RadioButton34.Checked = True
                Me.Label12.Text = "%"
            Else
                Me.RadioButton35.Checked = True
                Me.Label12.Text = "Mb"
            End If
            Me.CheckMemoryValue.Text = Parameters.MemoryThreshold
            Select Case Parameters.MemoryCheckTime
                Case 600
                    Me.RadioButton36.Checked = True
                Case 1800
                    Me.RadioButton37.Checked = True
                Case 3600
                    Me.RadioButton38.Checked = True
                Case 7200
                    Me.RadioButton39.Checked = True
                Case 21600
                    Me.RadioButton40.Checked = True
                Case 86400
                    Me.RadioButton41.Checked = True
                Case Else
                    Me.RadioButton42.Checked = True
            End Select
            Me.CheckMemoryTime.Text = CStr(Parameters.MemoryCheckTime)
            Me.CheckMemoryEnabled.Checked = Parameters.MemoryCheckEnabled

            Dim drives As Object = Environment.GetLogicalDrives
            Dim aDrive As String
            Dim aTree As DirectoryInfo
            Dim aNode As TreeNode

            ' GetLogicalDrives returns a string array held as Object, so For Each enumerates it
            ' late-bound. Each drive that is not removable gets a root node in TreeViewFileSystem
            ' before CheckNode and AddFolderNode are called on it.
            For Each aDrive In drives
                ' An IOException from one drive skips only that drive. Any other exception reaches
                ' the outer Catch and ends the application.
                Try
                    If Not IsARemovableDisk(aDrive) Then
                        aTree = New DirectoryInfo(aDrive)
                        aNode = New TreeNode
                        aNode.Text = aDrive

                        Me.TreeViewFileSystem.Nodes.Add(aNode)

                        CheckNode(aNode)
                        AddFolderNode(aTree, aNode, 1)

                    End If
                Catch ex As IOException
                End Try
            Next

            ' Patterns are added after the drive tree and before the file check flags.
            If Parameters.FilePatternsArray.Length > 0 Then
                Me.ListBoxFilePattern.Items.AddRange(Parameters.FilePatternsArray)
            End If

            Me.CheckFilesEnabled.Checked = Parameters.FileCheckEnabled
            Me.chkAttributes.Checked = Parameters.FileCheckAttributes
            Me.chkCreationTime.Checked = Parameters.FileCheckCreationTime
            Me.chkFolderName.Checked = Parameters.FileCheckDirectoryName
            Me.chkFileName.Checked = Parameters.FileCheckFileName
            Me.chkLastAccess.Checked = Parameters.FileCheckLastAccess
            Me.chkLastWrite.Checked = Parameters.FileCheckLastWrite
            Me.chkSecuritySettings.Checked = Parameters.FileCheckSecurity
            Me.chkSize.Checked = Parameters.FileCheckSize
            Me.chkIncludeSubFolders.Checked = Parameters.FileCheckIncludeSubdirectories

            Me.Custom1FileName.Text = Parameters.CustomCheck1FileName
            Me.Custom1Alias.Text = Parameters.CustomCheck1Alias

            Select Case Parameters.CustomCheck1Time
                Case 600
                    Me.RadioButton3.Checked = True
                Case 1800
                    Me.RadioButton4.Checked = True
                Case 3600
                    Me.RadioButton5.Checked = True
                Case 7200
                    Me.RadioButton6.Checked = True
                Case 21600
                    Me.RadioButton7.Checked = True
                Case 86400
                    Me.RadioButton8.Checked = True
                Case Else
                    Me.RadioButton9.Checked = True
            End Select
            Me.CheckCustom1Time.Text = CStr(Parameters.CustomCheck1Time)
            Me.CheckCustom1Enabled.Checked = Parameters.CustomCheck1Enabled

            ' The open dialog starts in the CustomScripts folder under the application base
            ' directory. The save dialog above starts in the startup path.
            Me.OpenFileDialog1.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & "\CustomScripts"
            ' This is called last, after every control has been filled from Parameters.
            AddHandle_To_EnableApplyButton()

        Catch ex As Exception
            ' Any load failure is shown and then End terminates the whole application at once. The
            ' form is never left half filled.
            MsgBox(ex.ToString + vbCrLf + ex.Message, MsgBoxStyle.Critical, "HealthMonitor")
            End
        End Try
    End Sub


    Private Sub SettingsFrm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Dim message As String
            ' The warning and the registry write happen only while Parameters still reports that
            ' defaults were loaded. Closing is not cancelled either way.
            If Parameters.LoadedDefaultParameters = True Then
                message = "You didn't save your parameters, the HealthMonitor service will be disabled !" & vbCrLf & _
                "If you want to modify it, please run services.msc"
                MsgBox(message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "HealthMonitor Interface")
                Dim Shell As Object = CreateObject("Wscript.Shell")
                ' The HealthMonitor service's Start value is written as 4, the Windows service
                ' start type for disabled, through WScript.Shell. The write targets HKLM and needs
                ' rights to do so; a failure is only logged to the text file.
                Shell.RegWrite("HKLM\SYSTEM\CurrentControlSet\Services\HealthMonitor\Start", 4, "REG_DWORD")
            End If
        Catch ex As Exception
            Main.TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try
    End Sub


    Private Sub SettingsFrm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' This runs after Closing, so the service start type has already been written when
        ' needed. A device a test left started is stopped, freeing its port.
        If device IsNot Nothing Then device.Stop()
        ' Main's reference to the form is disposed and then cleared, so the closed instance is not
        ' reached again through it.
        Main.SettingsForm.Dispose()
        Main.SettingsForm = Nothing
    End Sub

    ''' <summary>
    ''' Sections are validated in order, and the first failing validation stops the rest, so
    ''' later sections and the two startup flags are not stored. The result is True only when
    ''' every section passed, so a refused value is never saved.
    ''' </summary>
    Private Function RetrieveParameters() As Boolean
        ' The result starts as False, so every early Exit Function below returns False without
        ' needing its own assignment.
        RetrieveParameters = False
        Try
            'Retrieve parameters

            If ValidateSQLInfo() = False Then
                Exit Function
            End If

            If ValidateNotification() = False Then
                Exit Function
            End If

            If ValidateCheckDisk() = False Then
                Exit Function
            End If

            If ValidateCheckEvent() = False Then
                Exit Function
            End If

            If ValidateCheckService() = False Then
                Exit Function
            End If

            If ValidateCheckCPU() = False Then
                Exit Function
            End If

            If ValidateCheckMemory() = False Then
                Exit Function
            End If

            If ValidateCheckFiles() = False Then
                Exit Function
            End If

            If ValidateCheckCustom1() = False Then
                Exit Function
            End If

            ' The two startup flags are stored only after all nine section validations have
            ' passed.
            Parameters.CheckUpdateOnStartup = Me.CheckBox1.Checked
            Parameters.RunOnStartup = Me.StartUPInterface.Checked
            RetrieveParameters = True

        Catch ex As Exception
            RetrieveParameters = False
            ' Any exception from a validation is logged to the text file and reported as False.
            ' The user sees no message from this routine itself.
            Main.TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
        End Try

    End Function

End Class
