' Collects the settings form's inputs into the shared Parameters object, saves them and can
' restart the monitoring service. Each Validate function covers one area: notifications, SQL,
' disk, events, services, CPU, memory, files or the custom check. It rejects bad values with a
' message and focus on the offending control, copies control values into Parameters, and returns
' False on a rejection or any exception. The OK and Apply handlers call RetrieveParameters and,
' when it succeeds, Parameters.writeParameters; OK then offers to stop and restart the service
' through Main.myController. Edits to tab controls and tree views re-enable the Apply button,
' which a successful Apply disables.
Imports System.ServiceProcess
Imports System.IO
Imports System.Data.SqlClient


Partial Public Class SettingsFrm
    Inherits Form

    'Validate Settings parameters
    Private Function ValidateNotification() As Boolean
        ' Each check below runs on its own, so several invalid fields give several message boxes
        ' in a row, and focus ends on the last failing control. The result only ever goes from
        ' True to False, never back.
        Try
            ValidateNotification = True
            'Check e-mail params
            If InStr(TxtFrom.Text, "@") = 0 And EMailNotificationEnabled.Checked = True Then
                MsgBox("The Sender E-Mail value is incorrect !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                TxtFrom.Focus()
                ValidateNotification = False
            End If
            If InStr(TxtTo.Text, "@") = 0 And EMailNotificationEnabled.Checked = True Then
                MsgBox("The Receiver E-Mail value is incorrect !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                TxtTo.Focus()
                ValidateNotification = False
            End If
            ' The SMTP server is rejected only while it still equals the form's placeholder text
            ' exactly; an empty server name passes.
            If TxtSMTPServer.Text = "[my smtp server address]" And EMailNotificationEnabled.Checked = True Then
                MsgBox("The SMTP Server value is incorrect !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                TxtSMTPServer.Focus()
                ValidateNotification = False
            End If
            'SMTP Authentication
            If SMTPAuthentication.Checked = True Then
                If Trim(SMTPUsername.Text) = "" Then
                    MsgBox("The SMTP Username is empty !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                    SMTPUsername.Focus()
                    ValidateNotification = False
                End If
            End If

            'Check LogFile Par
            If LogFileNotificationEnabled.Checked = True Then
                If Trim(LogFileNotification.Text) = "" Then
                    MsgBox("The Log File Name is empty !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                    LogFileNotification.Focus()
                    ValidateNotification = False
                End If
            End If

            'Check NETSEND Par
            If NETSENDNotificationEnabled.Checked = True Then
                If Trim(TextBox4.Text) = "" Then
                    MsgBox("The NETSEND Receiver is empty !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                    TextBox4.Focus()
                    ValidateNotification = False
                End If
            End If

            'Check SMS Notification
            If SMSNotificationEnabled.Checked = True Then
                If Trim(SMSNotificationReceiver.Text) = "" Then
                    MsgBox("The SMS Receiver is not valid !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                    SMSNotificationReceiver.Focus()
                    ValidateNotification = False
                End If
            End If

            ' The SMS receiver and COM port are checked in separate blocks, so with both blank the
            ' user sees two messages.
            If SMSNotificationEnabled.Checked = True Then
                If Trim(SMSNotificationComPort.Text) = "" Then
                    MsgBox("The Com Port is not valid !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                    SMSNotificationComPort.Focus()
                    ValidateNotification = False
                End If
            End If

            'Check Script Notification
            If ScriptNotificationEnabled.Checked = True Then
                If Trim(ScriptNotificationPath.Text) = "" Then
                    MsgBox("The Script Path is not valid !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                    ScriptNotificationPath.Focus()
                    ValidateNotification = False
                End If
            End If

            ' Values are copied into Parameters even when a check above failed, so Parameters
            ' holds only accepted settings when this function returns True.
            Parameters.NotificationSender = TxtFrom.Text
            Parameters.NotificationReceiver = TxtTo.Text
            Parameters.NotificationSMTP = TxtSMTPServer.Text
            Parameters.NotificationSMTPAuthenticated = SMTPAuthentication.Checked
            Parameters.NotificationSMTPUsername = SMTPUsername.Text
            Parameters.NotificationSMTPPassword = SMTPPassword.Text
            Parameters.NotificationMailEnabled = EMailNotificationEnabled.Checked
            Parameters.NotificationLogFile = LogFileNotification.Text
            Parameters.NotificationLogFileEnabled = LogFileNotificationEnabled.Checked
            Parameters.NotificationNETSENDEnabled = NETSENDNotificationEnabled.Checked
            Parameters.NotificationNETSENDReceiver = TextBox4.Text
            Parameters.NotificationSMSReceiver = SMSNotificationReceiver.Text
            Parameters.NotificationSMSComPort = SMSNotificationComPort.Text
            Parameters.NotificationSMSEnabled = SMSNotificationEnabled.Checked
            Parameters.NotificationScriptPath = ScriptNotificationPath.Text
            Parameters.NotificationScriptArguments = ScriptNotificationArguments.Text
            Parameters.NotificationScriptEnabled = ScriptNotificationEnabled.Checked

            ' If none of the three radio buttons is checked, NotificationRule keeps its previous
            ' value.
            If RadioButton43.Checked = True Then Parameters.NotificationRule = "1"
            If RadioButton44.Checked = True Then Parameters.NotificationRule = "2"
            If RadioButton45.Checked = True Then Parameters.NotificationRule = "3"

            ' The timeout is stored as the combo box's raw text, with no numeric check here.
            Parameters.NotificationTimeOut = ComboBox1.Text()
            ' Any state of RadioButton47 other than checked stores Inclusion, including when
            ' neither option is selected.
            If RadioButton47.Checked = True Then
                Parameters.EventFilterLogic = "Exclusion"
            Else
                Parameters.EventFilterLogic = "Inclusion"
            End If
        Catch myException As Exception
            ValidateNotification = False
        End Try
    End Function

    'ValidateSQLInfo
    Private Function ValidateSQLInfo() As Boolean
        Try
            ' No field is checked, so this returns True unless an assignment throws. An empty
            ' server or database name is stored as is.
            ValidateSQLInfo = True

            Parameters.MSSQLServerName = TextBoxSqlServerName.Text
            Parameters.MSSQLDBName = TextBoxDBName.Text
            Parameters.MSSQLLogin = TextBoxSqlLoginAccount.Text
            Parameters.MSSQLPassword = TextBoxSqlLoginPassword.Text
            Parameters.MSSQLEnabled = CheckBoxSqlEnabled.Checked

        Catch myException As Exception
            ValidateSQLInfo = False
        End Try
    End Function

    'ValidateCheckDisk
    Private Function ValidateCheckDisk() As Boolean
        Try
            ValidateCheckDisk = True
            'Check Percentage Value
            If CInt(CheckDiskValue.Text) > 100 AndAlso RadioButton1.Checked = True AndAlso CheckDiskEnabled.Checked = True Then
                MsgBox("The Check Disk value is incorrect !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                CheckDiskValue.Focus()
                ValidateCheckDisk = False
            End If
            'Check Check Disk Time
            If CInt(CheckDiskTime.Text) < 60 AndAlso CheckDiskEnabled.Checked = True Then
                MsgBox("The Check Time value can't be < 60 sec !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                CheckDiskTime.Focus()
                ValidateCheckDisk = False
            End If
            'Type of Disk threshold
            Parameters.DiskCheckTime = CInt(CheckDiskTime.Text)
            Parameters.DiskCheckEnabled = CheckDiskEnabled.Checked
            If RadioButton1.Checked = True Then
                Parameters.DiskCheckType = "Percentage"
            Else
                Parameters.DiskCheckType = "Value"
            End If

            'Threshold
            Parameters.DiskThreshold = CDbl(CheckDiskValue.Text)
            Parameters.DiskCheckTime = CInt(CheckDiskTime.Text)

        Catch myException As Exception
            ValidateCheckDisk = False
        End Try
    End Function

    'ValidateCheckEvent
    Private Function ValidateCheckEvent() As Boolean
        Try
            ValidateCheckEvent = True
            Dim RootNode As TreeNode
            Dim ChildNode As TreeNode
            Dim parentnode As String
            Dim i As Integer = 0
            ' Starts from a 3 x 3 array. ReDim Preserve can resize only the last dimension, so
            ' each filter gets a new column. Row 0 holds the child node's text, row 1 a two-letter
            ' kind code taken from its root's text, and row 2 is not written here. With no child
            ' nodes the 3 x 3 array stays and EventFiltersNumber is 0, so readers must use the
            ' count, not the array bounds.
            ReDim Parameters.EventFilters(2, 2)
            ' Only nodes one level below each root become filters; the root nodes only name the
            ' kind.
            For Each RootNode In TreeView2.Nodes
                For Each ChildNode In RootNode.Nodes

                    ' The array grows to exactly i+1 columns before column i is written, so after
                    ' the loop its upper bound is EventFiltersNumber - 1.
                    ReDim Preserve Parameters.EventFilters(2, i)

                    parentnode = RootNode.Text
                    ' Roots with any other text leave row 1 of the column as Nothing. Example:
                    ' root 'Event ID' with children '100' and '200', then 'Event Source' with
                    ' 'Disk', gives columns (100, ID), (200, ID), (Disk, SO) and a count of 3.
                    If parentnode = "Event ID" Then Parameters.EventFilters(1, i) = "ID"
                    If parentnode = "Event Source" Then Parameters.EventFilters(1, i) = "SO"
                    If parentnode = "Event Category" Then Parameters.EventFilters(1, i) = "CA"
                    If parentnode = "Event Type" Then Parameters.EventFilters(1, i) = "TY"
                    If parentnode = "Event Message" Then Parameters.EventFilters(1, i) = "ME"
                    Parameters.EventFilters(0, i) = ChildNode.Text
                    i = i + 1
                Next ChildNode
            Next RootNode

            Parameters.EventFiltersNumber = i
            Parameters.EventCheckEnabled = CheckEventEnabled.Checked
        Catch myException As Exception
            ValidateCheckEvent = False
        End Try
    End Function

    'ValidateCheckService
    Private Function ValidateCheckService() As Boolean
        Try
            ValidateCheckService = True
            'Check Check Time
            If CInt(CheckServiceTime.Text) < 60 AndAlso CheckServiceEnabled.Checked = True Then
                MsgBox("The Check Time value can't be < 60 sec !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                CheckServiceTime.Focus()
                ValidateCheckService = False
            End If
            Dim RootNode As TreeNode
            Dim i As Integer = 0

            'loop through services arrays
            For Each RootNode In TreeView1.Nodes

                Parameters.ServiceArray(1, i) = RootNode.Text
                If RootNode.Checked Then
                    Parameters.ServiceArray(0, i) = "1"
                Else
                    Parameters.ServiceArray(0, i) = "0"
                End If
                i = i + 1
            Next RootNode

            ' The interval is stored even when the check above rejected it.
            Parameters.ServiceCheckTime = CInt(CheckServiceTime.Text)
            Parameters.ServiceCheckEnabled = CheckServiceEnabled.Checked

        Catch myException As Exception
            ValidateCheckService = False
        End Try
    End Function

    'ValidateCheckCPU
    Private Function ValidateCheckCPU() As Boolean
        Try
            ValidateCheckCPU = True
            'Check Threshold Value
            If CInt(CheckCPUValue.Text) > 100 Or CInt(CheckCPUValue.Text) < 0 Then
                MsgBox("The Check CPU value is incorrect !", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
                CheckCPUValue.Focus()
                ValidateCheckCPU = False
            End If
            'Check Check Time
            If CInt(CheckCPUTime.Text) < 60 AndAlso CheckCPUEnabled.Checked = True Then
                MsgBox("The Check Time value can't be < 60 sec !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                CheckCPUTime.Focus()
                ValidateCheckCPU = False
            End If
            'Type of CPU Check
            Parameters.CPUCheckTime = CInt(CheckCPUTime.Text)
            Parameters.CPUCheckEnabled = CheckCPUEnabled.Checked
            ' Any selection other than the first two options, including none, stores Accurate.
            If RadioButton31.Checked = True Then
                Parameters.CPUCheckType = "Simple"
            ElseIf RadioButton32.Checked = True Then
                Parameters.CPUCheckType = "Medium"
            Else
                Parameters.CPUCheckType = "Accurate"
            End If
            'Threshold
            Parameters.CPUThreshold = CDbl(CheckCPUValue.Text)

        Catch myException As Exception
            ValidateCheckCPU = False
        End Try
    End Function

    'ValidateCheckMemory
    Private Function ValidateCheckMemory() As Boolean
        Try
            ValidateCheckMemory = True
            'Check Check Time
            If CInt(CheckMemoryTime.Text) < 60 AndAlso CheckMemoryEnabled.Checked = True Then
                MsgBox("The Check Time value can't be < 60 sec !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                CheckMemoryTime.Focus()
                ValidateCheckMemory = False
            End If
            'Type of Memory threshold
            Parameters.MemoryCheckTime = CInt(CheckMemoryTime.Text)
            Parameters.MemoryCheckEnabled = CheckMemoryEnabled.Checked
            If RadioButton34.Checked = True Then
                Parameters.MemoryCheckType = "Percentage"
            Else
                Parameters.MemoryCheckType = "Value"
            End If

            'Threshold
            Parameters.MemoryThreshold = CDbl(CheckMemoryValue.Text)

        Catch myException As Exception
            ValidateCheckMemory = False
        End Try
    End Function

    'ValidateCheckFiles
    Private Function ValidateCheckFiles() As Boolean
        Dim FolderParameterString As String = ""
        Dim i As Integer = 0
        Dim FilePatternsNumber As Integer = 0
        Try
            ValidateCheckFiles = True
            ' ExtractSelectedFolders returns each checked folder's full path followed by ';', and
            ' the trailing separator is removed before splitting. Example: 'C:\Data;C:\Logs;'
            ' becomes {'C:\Data', 'C:\Logs'}.
            FolderParameterString = ExtractSelectedFolders(TreeViewFileSystem.Nodes)
            ' When no folder is checked, FoldersArray keeps whatever it held before.
            If FolderParameterString <> "" Then
                FolderParameterString = FolderParameterString.Remove(FolderParameterString.Length - 1, 1)
                Parameters.FoldersArray = FolderParameterString.Split(";"c)
            End If
            FilePatternsNumber = ListBoxFilePattern.Items.Count
            ' An empty pattern list likewise leaves FilePatternsArray unchanged. Otherwise the
            ' array is resized to exactly one slot per list item, in list order.
            If FilePatternsNumber <> 0 Then
                ReDim Parameters.FilePatternsArray(FilePatternsNumber - 1)
                For i = 0 To FilePatternsNumber - 1
                    Parameters.FilePatternsArray(i) = CStr(ListBoxFilePattern.Items.Item(i))
                Next
            End If
            Parameters.FileCheckEnabled = CheckFilesEnabled.Checked
            Parameters.FileCheckAttributes = chkAttributes.Checked
            Parameters.FileCheckCreationTime = chkCreationTime.Checked
            Parameters.FileCheckDirectoryName = chkFolderName.Checked
            Parameters.FileCheckFileName = chkFileName.Checked
            Parameters.FileCheckLastAccess = chkLastAccess.Checked
            Parameters.FileCheckLastWrite = chkLastWrite.Checked
            Parameters.FileCheckSecurity = chkSecuritySettings.Checked
            Parameters.FileCheckSize = chkSize.Checked
            Parameters.FileCheckIncludeSubdirectories = chkIncludeSubFolders.Checked
        Catch myException As Exception
            ValidateCheckFiles = False
        End Try
    End Function

    ''' <summary>
    ''' Walks the tree depth-first and returns the FullPath of each checked node, each followed by
    ''' ';', in tree order. Checked nodes still recurse, so a checked child under a checked parent
    ''' is listed too; unchecked nodes contribute only what their descendants return. FullPath joins
    ''' node texts with the tree's PathSeparator, so a checked child 'Data' under root 'D:' gives
    ''' 'D:\Data;'.
    ''' </summary>
    Private Function ExtractSelectedFolders(ByVal Nodes As TreeNodeCollection)
        Dim tnParent As TreeNode
        Dim str As String = ""
        ExtractSelectedFolders = ""
        For Each tnParent In Nodes
            If tnParent.Checked Then
                ExtractSelectedFolders = ExtractSelectedFolders & tnParent.FullPath & ";" & ExtractSelectedFolders(tnParent.Nodes)
            Else
                str = ExtractSelectedFolders(tnParent.Nodes)
                If str <> "" Then
                    If ExtractSelectedFolders <> "" Then
                        ExtractSelectedFolders &= str
                    Else
                        ExtractSelectedFolders = str
                    End If
                End If
            End If
        Next
    End Function

    'ValidateCheckCustom1
    Private Function ValidateCheckCustom1() As Boolean
        Try
            ' The file name and alias are stored before any check runs, so they reach Parameters
            ' even if this function later returns False.
            Parameters.CustomCheck1FileName = Custom1FileName.Text
            Parameters.CustomCheck1Alias = Custom1Alias.Text
            ValidateCheckCustom1 = True

            ' A blank file name fails only while the custom check is enabled. Trim makes a
            ' whitespace-only name count as blank.
            If Trim(Custom1FileName.Text) = "" AndAlso CheckCustom1Enabled.Checked = True Then
                MsgBox("The filename value is incorrect !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                Custom1FileName.Focus()
                ValidateCheckCustom1 = False
            End If
            If CInt(CheckCustom1Time.Text) < 60 AndAlso CheckCustom1Enabled.Checked = True Then
                MsgBox("The Check Time value can't be < 60 sec !", MsgBoxStyle.Exclamation, "HealthMonitor Interface")
                CheckCustom1Time.Focus()
                ValidateCheckCustom1 = False
            End If
            Parameters.CustomCheck1Time = CInt(CheckCustom1Time.Text)
            Parameters.CustomCheck1Enabled = CheckCustom1Enabled.Checked

        Catch myException As Exception
            ValidateCheckCustom1 = False
        End Try
    End Function

    'OK Button Handle
    Private Sub OKbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKbutton.Click
        Try
            ' Nothing is saved and the form stays open when RetrieveParameters returns False.
            ' After a successful save, the form closes whichever answer the user gives to the
            ' restart prompt.
            If RetrieveParameters() Then
                If Not Parameters.writeParameters() Then
                    MsgBox("Failed to save parameters, check registry permission and log file", MsgBoxStyle.Exclamation, "Healthmonitor")
                Else
                    If MsgBox("In order to apply these settings," & vbCrLf & "HealthMonitor Service must be restarted" & vbCrLf & "Do you want to do it now ?", MsgBoxStyle.YesNo, "Healthmonitor") = MsgBoxResult.Yes Then
                        ' Refresh reloads the controller's cached status, which every status test
                        ' below relies on.
                        Main.myController.Refresh()
                        ' A service still starting, pausing or continuing is waited for, then a
                        ' running or paused one is stopped.
                        Do While Main.myController.Status.ToString().EndsWith("Pending") AndAlso Main.myController.Status.ToString() <> "StopPending"
                            Main.myController.Refresh()
                        Loop
                        If Main.myController.Status.ToString() = "Running" Or Main.myController.Status.ToString() = "Paused" Then Main.myController.Stop()
                        ' Polls with no delay or timeout on the UI thread, so the form is
                        ' unresponsive until the service reports Stopped, and a service that never
                        ' stops keeps this loop running.
                        Do While Main.myController.Status.ToString <> "Stopped"
                            Main.myController.Refresh()
                        Loop
                        ' Start is issued without waiting for Running, and the form closes right
                        ' after.
                        Main.myController.Start()
                    End If
                    Me.Close()
                End If
            End If
        Catch myException As InvalidOperationException
            ' Reached when the controller cannot find or control the service. Every other
            ' exception is only written to the log file with a timestamp.
            MsgBox("HealthMonitor service is not installed or the service is disbaled !", MsgBoxStyle.Exclamation, "HealthMonitor Interface Notification")
        Catch myException As Exception
            Main.TextFileLogging(Now() & vbCrLf & myException.Message & vbCrLf & myException.ToString & vbCrLf & "-----------------")
        End Try
    End Sub

    'Cancel Button Handle
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' Closes without saving; anything already written by an earlier Apply stays saved.
        Me.Close()
    End Sub

    'Apply Button Handle
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        If RetrieveParameters() Then
            If Not Parameters.writeParameters() Then
                MsgBox("Failed to save parameters, check registry permission and log file", MsgBoxStyle.Exclamation, "Healthmonitor")
            Else
                ' A disabled Apply marks the settings as saved; any later edit re-enables it
                ' through the handlers below.
                ApplyButton.Enabled = False
            End If
        End If
    End Sub

    'Add Handle to settingsFrm control items
    Private Function AddHandle_To_EnableApplyButton()
        ' Searches only the fixed nesting form, TabControl, TabPage, GroupBox, control, and
        ' compares exact types with Is. Derived control types, and controls placed elsewhere, get
        ' no handler. Each call adds handlers again, and duplicates only re-enable the button once
        ' more.
        Try
            Dim oControl As Object
            Dim oTabControl As Object
            Dim oTabPage As Object
            Dim oControlTab As Object
            For Each oTabControl In Me.Controls
                If oTabControl.GetType() Is GetType(TabControl) Then
                    For Each oTabPage In CType(oTabControl, TabControl).Controls
                        If oTabPage.GetType() Is GetType(TabPage) Then
                            For Each oControlTab In CType(oTabPage, TabPage).Controls
                                If oControlTab.GetType() Is GetType(GroupBox) Then
                                    For Each oControl In CType(oControlTab, GroupBox).Controls
                                        If oControl.GetType() Is GetType(TextBox) Then
                                            ' ActivateApplyButton_Click has the standard sender
                                            ' and EventArgs signature, so one method serves
                                            ' TextChanged, CheckedChanged and the button's Click.
                                            AddHandler CType(oControl, TextBox).TextChanged, AddressOf ActivateApplyButton_Click
                                        ElseIf oControl.GetType() Is GetType(CheckBox) Then
                                            AddHandler CType(oControl, CheckBox).CheckedChanged, AddressOf ActivateApplyButton_Click
                                        ElseIf oControl.GetType() Is GetType(RadioButton) Then
                                            AddHandler CType(oControl, RadioButton).CheckedChanged, AddressOf ActivateApplyButton_Click
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Catch myException As Exception
            Main.TextFileLogging(Now() & vbCrLf & myException.Message & vbCrLf & myException.ToString & vbCrLf & "-----------------")
        End Try
    End Function

    Private Sub TreeViewFileSystem_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFileSystem.AfterCheck
        ' Tree view check marks are outside the handler walk above, so these trees re-enable Apply
        ' through their own AfterCheck handlers.
        ApplyButton.Enabled = True
    End Sub

    'Treeview Handle
    Private Sub TreeView1_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        ApplyButton.Enabled = True
    End Sub

    'Enable Apply Button
    Private Sub ActivateApplyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateApplyButton.Click
        ApplyButton.Enabled = True
    End Sub

    Private Sub ProxyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProxyButton.Click
        Try
            ' The proxy dialog is shown modelessly, and its fields are filled from Parameters
            ' after it appears, so this method returns at once. Nothing here reads the edited
            ' values back.
            Dim MyProxy As New ProxyCfg
            MyProxy.Show()
            MyProxy.Address.Text = Parameters.ProxyAddress
            MyProxy.Port.Text = Parameters.ProxyPort
            MyProxy.Username.Text = Parameters.ProxyUser
            MyProxy.Password.Text = Parameters.ProxyPassword
            MyProxy.CheckBox1.Checked = Parameters.ProxyAuthenticated
        Catch myException As Exception
            MsgBox(myException.Message, MsgBoxStyle.Exclamation, "Healthmonitor")
        End Try
    End Sub
End Class
