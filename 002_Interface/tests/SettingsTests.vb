<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The settings program, through its own module and windows, on Mono's registry.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private Const Service As String = "SYSTEM\CurrentControlSet\Services\HMTestService"

    Public Sub New()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\HealthMonitor", False)
        Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Services\HealthMonitor", False)
        Using Run = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            Run.DeleteValue("HealthMonitor", False)
        End Using
        Using Key = Registry.LocalMachine.CreateSubKey(Service)
            Key.SetValue("DisplayName", "HM Test Service")
            Key.SetValue("Start", 2)
            Key.SetValue("ImagePath", "/usr/bin/hm-test-service")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Dispose()
        Next
        Parameters.LoadedDefaultParameters = False
        Registry.LocalMachine.DeleteSubKeyTree(Service, False)
    End Sub

    Private Shared Function Saved(valuePath As String) As Object
        Dim i = valuePath.LastIndexOf("\")
        Using Key = Registry.LocalMachine.OpenSubKey("SOFTWARE\HealthMonitor\" & valuePath.Substring(0, i))
            Return If(Key Is Nothing, Nothing, Key.GetValue(valuePath.Substring(i + 1)))
        End Using
    End Function

    Private Shared Function OpenSettings() As SettingsFrm
        Main.ShowSettings(Nothing, Nothing)
        Application.DoEvents()
        Return Main.SettingsForm
    End Function

    Private Shared Sub Leave(box As Control)
        box.GetType().GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    ' Brings the page holding the control to the front, as a user's click on its tab does.
    Private Shared Sub ShowPage(Box As Control)
        Dim Page As Control = Box
        While Not TypeOf Page Is TabPage
            Page = Page.Parent
        End While
        CType(Page.Parent, TabControl).SelectedTab = Page
        Application.DoEvents()
    End Sub

    ' Right-clicks the node in the event filter tree and picks the one menu entry, which must read
    ' Expected.
    Private Shared Sub RightClick(Settings As SettingsFrm, Node As TreeNode, Expected As String)
        ShowPage(Settings.TreeView2)
        Node.EnsureVisible()
        Cursor.Position = Settings.TreeView2.PointToScreen(New Drawing.Point(Node.Bounds.X + 2, Node.Bounds.Y + 2))
        Settings.cntMenuEvent.GetType().GetMethod("OnPopup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Settings.cntMenuEvent, {EventArgs.Empty})
        Dim Item = Settings.cntMenuEvent.MenuItems(0)
        Assert.Equal(Expected, Item.Text)
        Item.PerformClick()
    End Sub

    <Fact>
    Public Sub FirstStartLoadsDefaultsAndLaterStartsReadTheSavedSettings()
        Assert.False(Parameters.readParameters())
        Parameters.loadDefaultParameters()
        Assert.True(Parameters.LoadedDefaultParameters)
        Dim Index = Enumerable.Range(0, Parameters.NumOfService + 1).First(Function(i) Parameters.ServiceArray(1, i) = "HM Test Service")
        Assert.Equal("1", Parameters.ServiceArray(0, Index))

        Assert.True(Parameters.writeParameters())
        Assert.False(Parameters.LoadedDefaultParameters)
        Assert.True(Parameters.CheckRunOnStartup())
        ' A file pattern removed and saved is not read back.
        Parameters.FilePatternsArray = {"*.log", "*.tmp"}
        Assert.True(Parameters.writeParameters())
        Parameters.FilePatternsArray = {"*.log"}
        Assert.True(Parameters.writeParameters())

        Parameters.DiskThreshold = 0
        Parameters.EventFiltersNumber = 0
        Assert.True(Parameters.readParameters())
        Assert.Equal(10, Parameters.DiskThreshold)
        Assert.Equal(13, Parameters.EventFiltersNumber)
        Assert.Contains("Perflib", Enumerable.Range(0, 13).Select(Function(i) Parameters.EventFilters(0, i)))
        Assert.Equal({"*.log"}, Parameters.FilePatternsArray)
        Assert.Equal("1", Saved("CheckService\ServiceList\HM Test Service"))
    End Sub

    <Fact>
    Public Sub SettingsWindowShowsEveryPageFromTheRegistry()
        Parameters.loadDefaultParameters()
        Parameters.DiskThreshold = 25
        Parameters.CPUThreshold = 70
        Parameters.FilePatternsArray = {"*.log"}
        Parameters.writeParameters()
        Assert.True(Parameters.readParameters())

        Dim Settings = OpenSettings()

        Assert.Equal("25", Settings.CheckDiskValue.Text)
        Assert.Equal(70, Settings.TrackBar1.Value)
        Assert.Equal(9, Settings.TreeView2.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Event ID").Nodes.Count)
        Assert.True(Settings.TreeView1.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "HM Test Service").Checked)
        Assert.Equal({"*.log"}, Settings.ListBoxFilePattern.Items.Cast(Of String)())
        Assert.NotEmpty(Settings.TreeViewFileSystem.Nodes)
        Assert.False(Settings.ApplyButton.Enabled)
    End Sub

    <Fact>
    Public Sub EditingFillsPresetsChecksValuesAndTurnsApplyOn()
        Parameters.loadDefaultParameters()
        Parameters.writeParameters()
        Dim Settings = OpenSettings()

        Settings.RadioButton13.Checked = True
        Assert.Equal("86400", Settings.CheckDiskTime.Text)
        Assert.True(Settings.ApplyButton.Enabled)

        Using Answers As New Dialogs({"OK"}, {"OK", "4242"}, {"Yes"}, {"OK", "*.tmp"})
            Settings.CheckDiskTime.Text = "soon"
            Leave(Settings.CheckDiskTime)
            Assert.Contains("Healthmonitor Interface: The value is incorrect", Answers.Seen)

            Settings.TrackBar1.Value = 55
            Settings.GetType().GetMethod("TrackBar1_Scroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Settings, {Settings.TrackBar1, EventArgs.Empty})
            Assert.Equal("55", Settings.CheckCPUValue.Text)

            Dim IDNode = Settings.TreeView2.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Event ID")
            RightClick(Settings, IDNode, "Add Filter")
            Dim Added = IDNode.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "4242")
            RightClick(Settings, Added, "Delete Filter")
            Assert.DoesNotContain(Added, IDNode.Nodes.Cast(Of TreeNode)())

            ShowPage(Settings.ButtonAddFilePattern)
            Settings.ButtonAddFilePattern.PerformClick()
            Assert.Contains("*.tmp", Settings.ListBoxFilePattern.Items.Cast(Of String)())
            Settings.ListBoxFilePattern.SelectedIndex = 0
            Settings.ButtonRemoveFilePattern.PerformClick()
            Assert.Empty(Settings.ListBoxFilePattern.Items)
        End Using

        ShowPage(Settings.Reload)
        Settings.TreeView1.Nodes.Clear()
        Settings.Reload.PerformClick()
        Assert.Contains("HM Test Service", Settings.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

        Dim Root = Settings.TreeViewFileSystem.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "/")
        Root.Expand()
        Dim Tmp = Root.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "tmp")
        Settings.ApplyButton.Enabled = False
        Tmp.Checked = True
        Assert.True(Settings.ApplyButton.Enabled)
    End Sub

    <Fact>
    Public Sub ApplyAndOkSaveValidSettingsAndRefuseWrongOnes()
        Parameters.loadDefaultParameters()
        Parameters.DiskCheckType = "Value"
        Parameters.writeParameters()
        Dim Settings = OpenSettings()

        Using Answers As New Dialogs({"OK"}, {"OK"}, {"OK"}, {"No"})
            Settings.CheckDiskTime.Text = "30"
            Settings.ApplyButton.PerformClick()
            Assert.Contains("HealthMonitor Interface: The Check Time value can't be < 60 sec !", Answers.Seen)
            Assert.Equal("3600", Saved("CheckDisk\DiskCheckTime"))
            Assert.True(Settings.ApplyButton.Enabled)

            Settings.CheckDiskTime.Text = "7200"
            Settings.StartUPInterface.Checked = False
            Settings.ApplyButton.PerformClick()
            Assert.Equal("7200", Saved("CheckDisk\DiskCheckTime"))
            Assert.False(Parameters.CheckRunOnStartup())
            Assert.False(Settings.ApplyButton.Enabled)

            ' A CPU threshold over 100, and a disk threshold over 100 once percentage is chosen, are refused.
            Settings.CheckCPUValue.Text = "150"
            Settings.ApplyButton.PerformClick()
            Assert.Contains("Healthmonitor Interface: The Check CPU value is incorrect !", Answers.Seen)
            Settings.CheckCPUValue.Text = "80"
            Settings.RadioButton1.Checked = True
            Settings.CheckDiskValue.Text = "150"
            Settings.ApplyButton.PerformClick()
            Assert.Contains("HealthMonitor Interface: The Check Disk value is incorrect !", Answers.Seen)
            Assert.Equal("Value", Saved("CheckDisk\DiskCheckType"))
            Settings.CheckDiskValue.Text = "20"

            Settings.CheckMemoryValue.Text = "35"
            Settings.SMSNotificationComPort.Text = "COM1"
            Settings.OKbutton.PerformClick()
            Assert.Equal("35", Saved("CheckMemory\MemoryThreshold"))
            Assert.Equal("80", Saved("CheckCPU\CPUThreshold"))
            Assert.Equal("Percentage", Saved("CheckDisk\DiskCheckType"))
            Assert.Equal("COM1", Saved("Notification\NotificationSMSComPort"))
            Assert.True(Settings.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWithUnsavedDefaultsDisablesTheService()
        Parameters.loadDefaultParameters()
        Dim Settings = OpenSettings()

        Using Answers As New Dialogs({"OK"})
            Settings.CancelBtn.PerformClick()
            Assert.Single(Answers.Seen)
        End Using

        Using Key = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\HealthMonitor")
            Assert.Equal(4, Key.GetValue("Start"))
        End Using
        Assert.Null(Main.SettingsForm)
    End Sub

    <Fact>
    Public Sub ProxyWindowShowsAndSavesTheProxySettings()
        Parameters.loadDefaultParameters()
        Parameters.ProxyAddress = "proxy.example"
        Parameters.writeParameters()
        Dim Settings = OpenSettings()

        Settings.ProxyButton.PerformClick()
        Dim Proxy = Application.OpenForms.OfType(Of ProxyCfg)().Single()
        Assert.Equal("proxy.example", Proxy.Address.Text)
        Proxy.Port.Text = "3128"
        Proxy.CheckBox1.Checked = True
        Proxy.OKbutton.PerformClick()

        Using Answers As New Dialogs({"No"})
            Settings.OKbutton.PerformClick()
        End Using
        Assert.Equal("3128", Saved("General\ProxyPort"))
        Assert.Equal("True", Saved("General\ProxyAuthenticated"))
    End Sub

    <Fact>
    Public Sub TestButtonsSendMailNetSendAndRunTheScript()
        Dim Folder = Path.Combine(Path.GetTempPath(), "hm-buttons-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/bin"))
        Environment.SetEnvironmentVariable("PATH", Stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("NET_SEND_LOG", Path.Combine(Folder, "netsend.log"))
        Parameters.loadDefaultParameters()
        Parameters.NotificationSMTPAuthenticated = False
        Dim Settings = OpenSettings()
        Settings.TxtSMTPServer.Text = "127.0.0.1"
        Settings.TxtTo.Text = "admin@example.org"
        Settings.TxtFrom.Text = "monitor@example.org"
        Settings.TxtFromName.Text = "HealthMonitor"
        Settings.TextBox4.Text = "ADMIN-PC"
        Dim Script = Path.Combine(Folder, "notify.sh")
        File.WriteAllText(Script, "#!/bin/sh" & vbLf & "echo ""$1"" > " & Path.Combine(Folder, "script.out") & vbLf)
        Process.Start("chmod", "+x " & Script).WaitForExit()
        Settings.ScriptNotificationPath.Text = Script
        Settings.ScriptNotificationArguments.Text = "%S: %M"

        Using Smtp As New Process()
            Smtp.StartInfo = New ProcessStartInfo("/usr/bin/python3", "-u -m aiosmtpd -n -l 127.0.0.1:25") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Smtp.Start()
            Try
                Threading.Thread.Sleep(1500)
                Using Answers As New Dialogs({"OK"})
                    ShowPage(Settings.Button1)
                    Settings.Button1.PerformClick()
                    Assert.Contains("HealthMonitor Interface: E-Mail Notification Test Completed Succesful !", Answers.Seen)
                End Using
            Finally
                If Not Smtp.HasExited Then Smtp.Kill()
            End Try
            Dim Received = Smtp.StandardOutput.ReadToEnd()
            Assert.Contains("Subject: Healthmonitor - Notification", Received)
            Assert.Contains("From: ""HealthMonitor"" <monitor@example.org>", Received)
        End Using

        ShowPage(Settings.Button2)
        Settings.Button2.PerformClick()
        ShowPage(Settings.TestScriptNotification)
        Settings.TestScriptNotification.PerformClick()
        Dim Until = Date.Now.AddSeconds(10)
        While Not (File.Exists(Path.Combine(Folder, "netsend.log")) AndAlso File.Exists(Path.Combine(Folder, "script.out"))) AndAlso Date.Now < Until
            Threading.Thread.Sleep(100)
        End While
        Assert.Equal("ADMIN-PC Healthmonitor NET SEND Notification Test Completed Succesful !" & vbLf, File.ReadAllText(Path.Combine(Folder, "netsend.log")))
        Assert.Equal("Script Notification Test: Test Completed Succesful !" & vbLf, File.ReadAllText(Path.Combine(Folder, "script.out")))
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub TestPhoneShowsTheModemAndTestSmsSendsTheTestMessage()
        Dim Folder = Path.Combine(Path.GetTempPath(), "hm-sms-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim Script = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/gsm-modem/gsm_modem.py"))
        Dim Link = Path.Combine(Folder, "modem")
        Dim Modem = Process.Start(New ProcessStartInfo("/usr/bin/python3", Script & " --link " & Link & " --sent " & Path.Combine(Folder, "sent.txt") & " --inbox " & Path.Combine(Folder, "inbox")) With {.UseShellExecute = False})
        Try
            Dim Until = Date.Now.AddSeconds(20)
            While Not File.Exists(Link) AndAlso Date.Now < Until
                Threading.Thread.Sleep(100)
            End While
            Environment.SetEnvironmentVariable("GSMLINK_COM3", Link)
            Parameters.loadDefaultParameters()
            Dim Settings = OpenSettings()
            Settings.SMSNotificationComPort.Text = "COM3"
            Settings.SMSNotificationReceiver.Text = "+4912345"

            Using Answers As New Dialogs({"OK"}, {"OK"}, {"OK"})
                ShowPage(Settings.TestPhone)
                Settings.TestPhone.PerformClick()
                Assert.Contains("HealthMonitor Interface: Manufacturer: GsmLink" & vbCrLf & "Model: Modemstand-in" & vbCrLf & "Serial N.: 350000000000001" & vbCrLf, Answers.Seen)
                Assert.True(Settings.Button3.Enabled)

                ' Pressed twice: the second test opens the port that the first one's device held.
                For Press = 1 To 2
                    Settings.Button3.PerformClick()
                    Until = Date.Now.AddSeconds(30)
                    While Answers.Seen.Count < Press + 1 AndAlso Date.Now < Until
                        Application.DoEvents()
                        Threading.Thread.Sleep(50)
                    End While
                    Assert.Equal("Interface: Healthmonitor SMS Notification Test Completed Succesful !", Answers.Seen.Last())
                Next
            End Using
            Assert.Equal(2, File.ReadAllLines(Path.Combine(Folder, "sent.txt")).Length)
            Dim Sent As New GsmLink.SmsMessage(File.ReadAllLines(Path.Combine(Folder, "sent.txt"))(0))
            Assert.Equal("+4912345", Sent.PhoneNumber)
            Assert.Equal("Healthmonitor SMS Notification Test Completed Succesful !", Sent.Text)
        Finally
            If Main.SettingsForm IsNot Nothing AndAlso Main.SettingsForm.device IsNot Nothing Then Main.SettingsForm.device.Stop()
            Threading.Thread.Sleep(1500) ' the device's aborted threads end once their serial read returns
            Modem.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub TestConnectionButtonReportsTheLoginAndMakesTheDatabaseAndItsTables()
        Dim Database = "HMTest" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Tables = Function() SqlStandIn.Query("USE [" & Database & "]; SELECT count(*) AS NUM FROM [sysobjects] WHERE name LIKE 'Check%'").Single()(0)
        Parameters.loadDefaultParameters()
        Dim Settings = OpenSettings()
        ShowPage(Settings.ButtonTestConnect)
        Settings.TextBoxSqlServerName.Text = SqlStandIn.Setting("HM_SQL_SERVER")
        Settings.TextBoxDBName.Text = Database
        Settings.TextBoxSqlLoginAccount.Text = SqlStandIn.Setting("HM_SQL_LOGIN")
        Settings.TextBoxSqlLoginPassword.Text = "wrong"
        Using Answers As New Dialogs({"OK"})
            Settings.ButtonTestConnect.PerformClick()
            Assert.StartsWith("HealthMonitor Interface: SQL Server Connection Test Failed !" & vbCrLf & "System.Data.SqlClient.SqlException", Answers.Seen.Single())
            Assert.Contains("Login failed for user '" & Settings.TextBoxSqlLoginAccount.Text & "'", Answers.Seen.Single())
        End Using

        Settings.TextBoxSqlLoginPassword.Text = SqlStandIn.Setting("HM_SQL_PASSWORD")
        Using Answers As New Dialogs({"Yes"}, {"OK"}, {"OK"}, {"OK"})
            Settings.ButtonTestConnect.PerformClick()
            Assert.Equal({"Healthmonitor: Database doesn't exist, do you want to create it now ?", "Healthmonitor: Database created succesfully !", "Healthmonitor: DB structures created succesfully !", "HealthMonitor Interface: SQL Server Connection Test Completed Succesful !"}, Answers.Seen)
        End Using
        Assert.Equal(7, Tables())

        SqlStandIn.Query("USE [" & Database & "]; DROP TABLE [CheckFileSystem]")
        Using Answers As New Dialogs({"Yes"}, {"OK"})
            Settings.ButtonTestConnect.PerformClick()
            Assert.Equal({"Healthmonitor: Your DB schema need to be updated (Missing CheckFileSystem Table), do you want to do it now ?", "HealthMonitor Interface: SQL Server Connection Test Completed Succesful !"}, Answers.Seen)
        End Using
        Assert.Equal(7, Tables())
    End Sub

    ' Picks a file in one of the window's file dialogs, as the user's OK in that dialog does.
    Private Shared Sub ChooseFile(Dialog As FileDialog, FileName As String)
        Dialog.FileName = FileName
        Dialog.GetType().GetMethod("OnFileOk", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Dialog, {New ComponentModel.CancelEventArgs()})
    End Sub

    <Fact>
    Public Sub ExportWritesTheTickedGroupsAndImportBringsThemBack()
        Dim FileName = Path.Combine(Path.GetTempPath(), "hm-export.xml")
        Parameters.loadDefaultParameters()
        Parameters.DiskThreshold = 33
        Parameters.writeParameters()

        Main.ShowImportExport(Nothing, Nothing)
        Dim Export = Main.ImportExportForm
        Export.CheckBox8.Checked = False
        ChooseFile(Export.SaveFileDialog1, FileName)
        Using Answers As New Dialogs({"OK"})
            Export.Button1.PerformClick()
            Assert.Contains("Healthmonitor: Export complete", Answers.Seen)
        End Using
        Dim Text = File.ReadAllText(FileName)
        Assert.Contains("<Checks_Disk>", Text)
        Assert.DoesNotContain("<E-Mail_Notification>", Text)
        Export.Close()

        Parameters.DiskThreshold = 5
        Main.ShowImportExport(Nothing, Nothing)
        Dim Import = Main.ImportExportForm
        Using Answers As New Dialogs({"Cancel"}, {"OK"})
            ChooseFile(Import.OpenFileDialog1, FileName)
            Import.RadioButton2.Checked = True
            Assert.True(Import.CheckBox2.Checked)
            Assert.False(Import.CheckBox8.Checked)
            Import.Button1.PerformClick()
            Assert.Contains("Healthmonitor: Import complete, please save the settings using Apply button", Answers.Seen)
        End Using
        Assert.Equal(33, Parameters.DiskThreshold)
        Assert.True(Import.IsDisposed)
        Assert.True(Main.SettingsForm.ApplyButton.Enabled)
    End Sub

    <Fact>
    Public Sub ImportRefusesAFileThatIsNotXml()
        Dim FileName = Path.Combine(Path.GetTempPath(), "hm-export.txt")
        File.WriteAllText(FileName, "RunOnStartup=True")
        Parameters.loadDefaultParameters()
        Main.ShowImportExport(Nothing, Nothing)
        Dim Import = Main.ImportExportForm

        Using Answers As New Dialogs({"Cancel"}, {"OK"})
            ChooseFile(Import.OpenFileDialog1, FileName)
            Import.RadioButton2.Checked = True
            Assert.Contains("Healthmonitor: Failed to load file", Answers.Seen)
        End Using
        Assert.True(Import.RadioButton1.Checked)
    End Sub

End Class
