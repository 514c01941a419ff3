Imports System.IO

Partial Public Class SettingsFrm
    Inherits System.Windows.Forms.Form

#Region " End Declaration "
#Region "Disk Page"

#Region "Disk Percentage"
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            ' Only the unit label changes; the number already typed as threshold is not converted
            ' between percent and Mb.
            Label4.Text = "%"
        End If
    End Sub
#End Region

#Region "Disk Free Space"
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton1.CheckedChanged
        If RadioButton2.Checked Then
            Label4.Text = "Mb"
        End If
    End Sub
#End Region

#Region "CheckDiskTime"

    Private Sub RadioButton16_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton16.CheckedChanged
        If RadioButton16.Checked Then
            CheckDiskTime.Text = "600"
        End If
    End Sub

    Private Sub RadioButton15_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton15.CheckedChanged
        If RadioButton15.Checked Then
            CheckDiskTime.Text = "1800"
        End If
    End Sub

    Private Sub RadioButton14_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton14.CheckedChanged
        If RadioButton14.Checked Then
            CheckDiskTime.Text = "3600"
        End If
    End Sub

    Private Sub RadioButton11_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton11.CheckedChanged
        If RadioButton11.Checked Then
            CheckDiskTime.Text = "7200"
        End If
    End Sub

    Private Sub RadioButton12_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton12.CheckedChanged
        If RadioButton12.Checked Then
            CheckDiskTime.Text = "21600"
        End If
    End Sub

    Private Sub RadioButton13_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton13.CheckedChanged
        If RadioButton13.Checked Then
            CheckDiskTime.Text = "86400"
        End If
    End Sub
    Private Sub CheckDiskTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    CheckDiskTime.LostFocus
        If Not IsNumeric(CheckDiskTime.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            ' Focus is returned to the box so the user cannot leave it with a non-numeric value.
            CheckDiskTime.Focus()
        Else
            ' Any accepted typed value selects RadioButton10, even one equal to a preset. Setting
            ' Text from a preset radio does not raise LostFocus, so the presets skip this check.
            RadioButton10.Checked = True
        End If
    End Sub
#End Region

#End Region

#Region "Event Page"

#Region "Menu Choice"

    Private Sub cntMenuEvent_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    cntMenuEvent.Popup
        Try
            'if popup save the treenode
            'then I create a menuitem depeding on that treenode type
            rClickedNode = TreeView2.GetNodeAt(TreeView2.PointToClient(Cursor.Position))
            ' Assigning a new item to the WithEvents field mnuItem1 moves the Handles
            ' mnuItem1.Click wiring to that item.
            mnuItem1 = New MenuItem
            ' The menu is cleared before the node text is read, so a right-click on empty space
            ' makes rClickedNode Nothing, the exception is swallowed and the menu stays empty.
            cntMenuEvent.MenuItems.Clear()
            ' The category nodes get "Add Filter" and any other node, which is a filter value,
            ' gets "Delete Filter"; the decision rests only on the node text.
            Select Case rClickedNode.Text
                Case "Event ID"
                    mnuItem1.Text = "Add Filter"
                Case "Event Source"
                    mnuItem1.Text = "Add Filter"
                Case "Event Category"
                    mnuItem1.Text = "Add Filter"
                Case "Event Type"
                    mnuItem1.Text = "Add Filter"
                Case "Event Message"
                    mnuItem1.Text = "Add Filter"
                Case Else
                    mnuItem1.Text = "Delete Filter"
            End Select
            cntMenuEvent.MenuItems.AddRange(New MenuItem() {mnuItem1})
        Catch ex As Exception
        End Try
    End Sub
    Sub cntMenuItemsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItem1.Click
        'when clicked it check which item it is and do an operation 

        Dim newstring As String
        Dim action As String
        Dim NewNode As TreeNode
        action = CType(sender, System.Windows.Forms.MenuItem).Text

        Select Case action
            Case "Add Filter"

                newstring = InputBox("Insert the value for the new filter on " & rClickedNode.Text, "New Filter")
                NewNode = New TreeNode(newstring)
                ' The category names are refused because the popup would treat a filter with such
                ' a name as a category and offer "Add Filter" on it; an empty string covers both a
                ' blank entry and Cancel. Duplicate filters are not checked.
                Select Case newstring
                    Case Is = ""
                        MsgBox("The value is incorrect !", MsgBoxStyle.Information, "Healthmonitor")
                    Case "Event ID"
                        MsgBox("The value is incorrect !", MsgBoxStyle.Information, "Healthmonitor")
                    Case "Event Source"
                        MsgBox("The value is incorrect !", MsgBoxStyle.Information, "Healthmonitor")

                    Case "Event Category"
                        MsgBox("The value is incorrect !", MsgBoxStyle.Information, "Healthmonitor")

                    Case "Event Type"
                        MsgBox("The value is incorrect !", MsgBoxStyle.Information, "Healthmonitor")

                    Case "Event Message"
                        MsgBox("The value is incorrect !", MsgBoxStyle.Information, "Healthmonitor")

                    Case Else
                        rClickedNode.Nodes.Add(NewNode)
                End Select
            Case "Delete Filter"
                'Deletes the Node
                Dim intRetCode As Integer
                ' A filter node is always a child of a category node, so Parent is not Nothing
                ' here.
                intRetCode = MsgBox("Are you sure you want to delete: " & rClickedNode.Parent.Text _
                & ": " & rClickedNode.Text & " ?", MsgBoxStyle.YesNo, "Delete Filter")
                If intRetCode = vbYes Then
                    rClickedNode.Remove()
                End If

        End Select
    End Sub
#End Region


#End Region

#Region "Services Page"

#Region "CheckServiceTime"

    Private Sub RadioButton17_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton17.CheckedChanged
        If RadioButton17.Checked Then
            CheckServiceTime.Text = "600"
        End If
    End Sub

    Private Sub RadioButton18_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton18.CheckedChanged
        If RadioButton18.Checked Then
            CheckServiceTime.Text = "1800"
        End If
    End Sub

    Private Sub RadioButton19_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton19.CheckedChanged
        If RadioButton19.Checked Then
            CheckServiceTime.Text = "3600"
        End If
    End Sub

    Private Sub RadioButton20_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton20.CheckedChanged
        If RadioButton20.Checked Then
            CheckServiceTime.Text = "7200"
        End If
    End Sub

    Private Sub RadioButton21_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton21.CheckedChanged
        If RadioButton21.Checked Then
            CheckServiceTime.Text = "21600"
        End If
    End Sub

    Private Sub RadioButton22_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton22.CheckedChanged
        If RadioButton22.Checked Then
            CheckServiceTime.Text = "86400"
        End If
    End Sub
    Private Sub CheckServiceTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    CheckServiceTime.LostFocus
        If Not IsNumeric(CheckServiceTime.Text) Then

            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckServiceTime.Focus()

        Else
            RadioButton23.Checked = True
        End If

    End Sub
#End Region

    Private Sub Reload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    Reload.Click
        'get service from WMI
        'and add to the TreeView
        Dim i As Integer
        Dim objInstance As Object
        Dim objWMIService As Object
        Dim objItems As Object
        Parameters.NumOfService = 0
        objWMIService = GetObject("winmgmts:\\.")
        objItems = objWMIService.ExecQuery("SELECT * FROM Win32_Service")

        ' ServiceArray is filled from index 0 and never resized here, so its second dimension must
        ' hold at least as many entries as Win32_Service returns.
        For Each objInstance In objItems
            If objInstance.StartMode = "Auto" Then
                ' Row 0 of ServiceArray holds "1" for services that start automatically and "0"
                ' otherwise, and row 1 holds the display name; those marked "1" come up checked in
                ' TreeView1.
                Parameters.ServiceArray(0, Parameters.NumOfService) = "1"
            Else
                Parameters.ServiceArray(0, Parameters.NumOfService) = "0"
            End If
            Parameters.ServiceArray(1, Parameters.NumOfService) = objInstance.DisplayName
            Parameters.NumOfService += 1
        Next
        Parameters.NumOfService -= 1
        TreeView1.Nodes.Clear()
        Dim node As System.Windows.Forms.TreeNode
        ' The loop bound is inclusive because NumOfService was decremented to the last used index;
        ' with no services it is -1 and no node is added.
        For i = 0 To Parameters.NumOfService
            node = New TreeNode(Parameters.ServiceArray(1, i))
            If Parameters.ServiceArray(0, i) = "1" Then
                node.Checked = True
            End If
            TreeView1.Nodes.Add(node)
        Next
    End Sub
#End Region

#Region "CPU Page"

#Region "CPU Trackbar"
    Private Sub TrackBar1_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    TrackBar1.Scroll
        CheckCPUValue.Text = TrackBar1.Value
    End Sub

    Private Sub CheckCPUValue_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    CheckCPUValue.LostFocus
        ' The accepted range is above 0 and up to 100; the value is then copied to the trackbar to
        ' keep the two controls in step.
        If IsNumeric(CheckCPUValue.Text) AndAlso CDbl(CheckCPUValue.Text) <= 100 AndAlso CDbl(CheckCPUValue.Text) > 0 Then
            TrackBar1.Value = CheckCPUValue.Text
        Else
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckCPUValue.Focus()
        End If
    End Sub
#End Region

#Region "CheckCPUTime"

    Private Sub RadioButton24_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton24.CheckedChanged
        If RadioButton24.Checked Then
            CheckCPUTime.Text = "600"
        End If
    End Sub

    Private Sub RadioButton25_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton25.CheckedChanged
        If RadioButton25.Checked Then
            CheckCPUTime.Text = "1800"
        End If
    End Sub

    Private Sub RadioButton26_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton26.CheckedChanged
        If RadioButton26.Checked Then
            CheckCPUTime.Text = "3600"
        End If
    End Sub

    Private Sub RadioButton27_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton27.CheckedChanged
        If RadioButton27.Checked Then
            CheckCPUTime.Text = "7200"
        End If
    End Sub

    Private Sub RadioButton28_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton28.CheckedChanged
        If RadioButton28.Checked Then
            CheckCPUTime.Text = "21600"
        End If

    End Sub


    Private Sub RadioButton29_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton29.CheckedChanged
        If RadioButton29.Checked Then
            CheckCPUTime.Text = "86400"
        End If
    End Sub
    Private Sub CheckCPUTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    CheckCPUTime.LostFocus
        ' Check values 

        If Not IsNumeric(CheckCPUTime.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckCPUTime.Focus()
        ElseIf CDbl(CheckCPUTime.Text) < 60 Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckCPUTime.Focus()
        Else
            RadioButton30.Checked = True
        End If
    End Sub
#End Region

#End Region

#Region "Memory Page"

    Private Sub RadioButton34_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton34.CheckedChanged
        If RadioButton34.Checked Then
            ' As on the disk page, switching the unit leaves the memory threshold value
            ' unconverted.
            Label12.Text = "%"
        End If
    End Sub
#End Region

    Private Sub RadioButton35_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton35.CheckedChanged
        If RadioButton35.Checked Then
            Label12.Text = "Mb"
        End If
    End Sub
#Region "CheckMemoryTime"

    Private Sub RadioButton36_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton36.CheckedChanged
        If RadioButton36.Checked Then
            CheckMemoryTime.Text = "600"
        End If
    End Sub

    Private Sub RadioButton37_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton37.CheckedChanged
        If RadioButton37.Checked Then
            CheckMemoryTime.Text = "1800"
        End If
    End Sub

    Private Sub RadioButton38_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton38.CheckedChanged
        If RadioButton38.Checked Then
            CheckMemoryTime.Text = "3600"
        End If
    End Sub

    Private Sub RadioButton39_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton39.CheckedChanged
        If RadioButton39.Checked Then
            CheckMemoryTime.Text = "7200"
        End If
    End Sub

    Private Sub RadioButton40_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton40.CheckedChanged
        If RadioButton40.Checked Then
            CheckMemoryTime.Text = "21600"
        End If
    End Sub

    Private Sub RadioButton41_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RadioButton41.CheckedChanged
        If RadioButton41.Checked Then
            CheckMemoryTime.Text = "86400"
        End If
    End Sub
    Private Sub CheckMemoryTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    CheckMemoryTime.LostFocus
        If Not IsNumeric(CheckMemoryTime.Text) Then

            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckMemoryTime.Focus()

        Else
            RadioButton42.Checked = True
        End If

    End Sub
#End Region

#End Region

#Region "Custom1 - General Settings"

#Region "File Pattern"

    Private Sub ButtonAddFilePattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonAddFilePattern.Click
        Dim pattern As String = ""
        pattern = InputBox("Insert a file pattern to check. You can use DOS wildcards * and ?", "New file pattern")
        ' InputBox returns an empty string on Cancel, so Cancel adds nothing; duplicate patterns
        ' are allowed.
        If pattern <> "" Then
            ListBoxFilePattern.Items.Add(pattern)
        End If
    End Sub

    Private Sub ButtonRemoveFilePattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonRemoveFilePattern.Click
        Dim selected As Integer = ListBoxFilePattern.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected.
        If selected <> -1 Then
            ListBoxFilePattern.Items.RemoveAt(selected)
        End If
    End Sub

    Private Sub ButtonRemoveAllFilePattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ButtonRemoveAllFilePattern.Click
        ListBoxFilePattern.Items.Clear()
    End Sub

#End Region

#End Region

#Region "WinFile Page"

    Private Sub TreeViewFileSystem_BeforeExpand(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _
    TreeViewFileSystem.BeforeExpand
        Try
            Dim folder As DirectoryInfo = New DirectoryInfo(e.Node.FullPath)
            ' Children are cleared and re-read from disk on every expand, so the tree follows
            ' changes in the file system; a path the DirectoryInfo constructor rejects fails
            ' before this line and leaves the old children.
            e.Node.Nodes.Clear()
            ' Level 2 loads the children and grandchildren, so each new child already has subnodes
            ' and shows an expand sign before it is opened.
            AddFolderNode(folder, e.Node, 2)
        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & _
            vbCrLf & "-----------------")
        End Try
    End Sub
    Sub AddFolderNode(ByVal f As DirectoryInfo, ByRef parent As TreeNode, ByVal level As Integer)
        Try
            If level > 0 Then
                ' If GetDirectories throws, for example on access denied, only this folder's
                ' listing stops; the error is logged and its siblings are still added by the
                ' caller's loop.
                For Each d As DirectoryInfo In f.GetDirectories()
                    Dim node As TreeNode
                    node = New TreeNode()
                    node.Text = d.Name
                    ' skips hidden folders
                    If (d.Attributes And FileAttributes.Hidden) = 0 Then
                        parent.Nodes.Add(node)
                        CheckNode(node)
                        AddFolderNode(d, node, level - 1)
                    End If
                Next
            End If
        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & _
            vbCrLf & "-----------------")
        End Try
    End Sub
    Private Sub CheckNode(ByRef node As TreeNode)
        Try
            If Parameters.FoldersArray.Length > 0 Then
                ' Array.BinarySearch is only correct when Parameters.FoldersArray is sorted with
                ' the default string comparer, and each entry must match TreeNode.FullPath
                ' exactly, including the tree's PathSeparator and letter case.
                If Array.BinarySearch(Parameters.FoldersArray, node.FullPath) >= 0 Then
                    node.Checked = True
                End If
            End If
        Catch ex As Exception
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & _
            vbCrLf & "-----------------")
        End Try
    End Sub
    Private Function IsARemovableDisk(ByVal name As String) As Boolean
        Try
            IsARemovableDisk = False
            ' Left(name, 2) keeps the drive part, e.g. "C:\Temp" gives "C:"; backslash and quote
            ' are escaped because the value sits inside a quoted WQL string.
            Dim Sql As String = "SELECT * FROM Win32_LogicalDisk " & "WHERE DeviceID='" & _
            Microsoft.VisualBasic.Left(name, 2).Replace("\", "\\").Replace("'", "\'") & "'"
            Dim objWMIService As Object = GetObject( _
            "winmgmts:{impersonationLevel=impersonate,(Backup)}!\\.\root\cimv2")
            Dim Items As Object = objWMIService.ExecQuery(Sql)
            Dim Objt As Object
            For Each Objt In Items
                ' DriveType 3 is a local fixed disk in Win32_LogicalDisk, so every other type,
                ' including network and optical drives, counts as removable here.
                If Objt.DriveType <> 3 Then
                    IsARemovableDisk = True
                End If
            Next
        Catch ex As Exception
            ' No matching disk and any WMI error both give False.
            IsARemovableDisk = False
            TextFileLogging(Now() & vbCrLf & ex.Message & vbCrLf & ex.ToString & _
            vbCrLf & "-----------------")
        End Try
    End Function

#End Region

#Region "Custom1"

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        OpenFileDialog1.ShowDialog()
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' FileOk is raised only when the user confirms, so Cancel leaves the current file name.
        Custom1FileName.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked Then
            CheckCustom1Time.Text = "600"
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked Then
            CheckCustom1Time.Text = "1800"
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked Then
            CheckCustom1Time.Text = "3600"
        End If
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton6.CheckedChanged
        If RadioButton6.Checked Then
            CheckCustom1Time.Text = "7200"
        End If
    End Sub

    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton7.CheckedChanged
        If RadioButton7.Checked Then
            CheckCustom1Time.Text = "21600"
        End If
    End Sub

    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton8.CheckedChanged
        If RadioButton8.Checked Then
            CheckCustom1Time.Text = "86400"
        End If
    End Sub
    Private Sub CheckCustom1Time_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    CheckCustom1Time.LostFocus
        If Not IsNumeric(CheckCustom1Time.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckCustom1Time.Focus()
        ElseIf CDbl(CheckCustom1Time.Text) < 60 Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Healthmonitor Interface")
            CheckCustom1Time.Focus()
        Else
            RadioButton9.Checked = True
        End If

    End Sub

#End Region

#Region "Notification - General Settings"

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ' Cancel leaves the current log file name, because FileOk is raised only on confirm.
        LogFileNotification.Text = SaveFileDialog1.FileName
    End Sub

    Private Sub SelectLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    SelectLogFile.Click
        SaveFileDialog1.ShowDialog()
    End Sub

    Private Sub SMTPAuthentication_CheckedChanged(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles SMTPAuthentication.CheckedChanged
        If SMTPAuthentication.Checked = True Then
            SMTPUsername.Enabled = True
            SMTPPassword.Enabled = True
        Else
            SMTPUsername.Enabled = False
            SMTPPassword.Enabled = False
        End If
        ' This is mirrored into Parameters so the test send in Button1_Click knows whether to
        ' authenticate.
        Parameters.NotificationSMTPAuthenticated = SMTPAuthentication.Checked
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    Button1.Click
        Try
            Dim oMsg As Object = CreateObject("CDO.Message")
            Dim oConf As Object = CreateObject("CDO.Configuration")
            Dim Flds As Object = oConf.Fields
            ' sendusing 2 sends through the named SMTP server over the network rather than through
            ' a local pickup folder.
            Flds("http://schemas.microsoft.com/cdo/configuration/sendusing") = 2
            Flds("http://schemas.microsoft.com/cdo/configuration/smtpserver") = _
            TxtSMTPServer.Text
            Flds( _
            "http://schemas.microsoft.com/cdo/configuration/smtpConnectionTimeout") = 15
            ' This flag is only updated by SMTPAuthentication_CheckedChanged, so it reflects the
            ' last change of that box.
            If Parameters.NotificationSMTPAuthenticated Then
                ' smtpauthenticate 1 selects basic authentication with the user name and password
                ' below.
                Flds("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = _
                1
                Flds("http://schemas.microsoft.com/cdo/configuration/SendUserName") = _
                SMTPUsername.Text
                Flds("http://schemas.microsoft.com/cdo/configuration/SendPassword") = _
                SMTPPassword.Text
            End If

            ' The fields must be committed with Update before the configuration is attached to the
            ' message.
            Flds.Update()
            Dim strBody As String = "<html><p align='center'><font face='tahoma' size='2'>" & _
            "Test message generated at: " & Now().ToString() & _
            "<br><br>Visit&nbsp;<a href='http://project.example'>" & _
            "http://project.example</a></font></p></html>"
            With oMsg
                .Configuration = oConf
                .To = TxtTo.Text
                ' The display name from TxtFromName goes to From with the address from TxtFrom, which
                ' also goes to Sender.
                .From = """" & TxtFromName.Text & """ <" & TxtFrom.Text & ">"
                .Sender = TxtFrom.Text
                .Subject = "Healthmonitor - Notification"
                .HTMLBody = strBody
                .Send()
            End With

            MsgBox("E-Mail Notification Test Completed Succesful !", MsgBoxStyle.Information, _
            "HealthMonitor Interface")
        Catch ex As Exception
            MsgBox("Failed to send mail" & vbNewLine & ex.Message, MsgBoxStyle.Critical, _
            "HealthMonitor Interface")
        End Try
    End Sub
#End Region

End Class
