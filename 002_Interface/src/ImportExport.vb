' Lets the user copy chosen groups of monitoring settings between the shared Parameters store and
' an XML file, in either direction. Fifteen check boxes pick the sections. In export mode
' (RadioButton1), ExportParameters writes each ticked section as an element under a Configuration
' root. In import mode (RadioButton2), the chosen file is first scanned by ConfigFileIsValid,
' which ticks a box for every section element it finds. Button1 then runs ExportParameters or
' ImportParameters on the path the file dialogs stored in ExportFile or ImportFile, and prompts
' only while that path is still empty. Import reads each value back by element name, then opens a
' new settings form so the result can be applied.
Imports System.Xml

Public Class ImportExport

    ''' <summary>
    ''' Builds the designer controls, then calls Application.DoEvents so pending window messages are
    ''' processed before the constructor returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Switching to import mode clears every section box first, so once the file is picked only the
    ''' sections ConfigFileIsValid finds in it end up ticked. If the file cannot be read to the end,
    ''' the form goes back to export mode by checking RadioButton1. The handler also runs when
    ''' RadioButton2 is unchecked, but then it does nothing.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        Try
            If RadioButton2.Checked = True Then
                ResetCheckBox(False)
                ' The dialog result is not checked. A cancelled dialog leaves ImportFile as it
                ' was, so the previously chosen path, or an empty one, is what gets scanned next.
                OpenFileDialog1.ShowDialog()
                If ConfigFileIsValid(ImportFile) = False Then
                    RadioButton1.Checked = True
                End If
            End If
        Catch ex As Exception
            ' Any exception from picking or opening the file lands here, including one raised by
            ' the reader's constructor in ConfigFileIsValid; the radio buttons are left as they
            ' are.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Healthmonitor")
        End Try
    End Sub

    ''' <summary>
    ''' Paths chosen in the file dialogs stay set for the life of the form, so Button1 reuses them
    ''' without asking again.
    ''' </summary>
    Private ImportFile As String
    Private ExportFile As String

    ''' <summary>
    ''' Sets all fifteen section check boxes to one state; chkFileCheck is included alongside
    ''' CheckBox1 to CheckBox14.
    ''' </summary>
    Private Sub ResetCheckBox(ByVal status As Boolean)
        CheckBox1.Checked = status
        CheckBox2.Checked = status
        CheckBox3.Checked = status
        CheckBox4.Checked = status
        CheckBox5.Checked = status
        CheckBox6.Checked = status
        CheckBox7.Checked = status
        CheckBox8.Checked = status
        CheckBox9.Checked = status
        CheckBox10.Checked = status
        CheckBox11.Checked = status
        CheckBox12.Checked = status
        CheckBox13.Checked = status
        CheckBox14.Checked = status
        chkFileCheck.Checked = status
    End Sub

    ''' <summary>
    ''' RadioButton1 selects export; otherwise the button imports. When the matching path is still
    ''' empty the dialog is shown, and its FileOk handler fills the field. Testing the field again
    ''' after ShowDialog therefore tells whether the user confirmed a name. After a cancel the field
    ''' stays empty, and nothing is written or read.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RadioButton1.Checked = True Then
            If ExportFile = "" Then
                SaveFileDialog1.ShowDialog()
                If ExportFile <> "" Then
                    ExportParameters(ExportFile)
                End If
            Else
                ' A path kept from an earlier choice is used directly, so repeated exports write
                ' to the same file without prompting.
                ExportParameters(ExportFile)
            End If
        Else
            If ImportFile = "" Then
                OpenFileDialog1.ShowDialog()
                If ImportFile <> "" Then
                    ImportParameters(ImportFile)
                End If
            Else
                ImportParameters(ImportFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' FileOk fires only when the user confirms a name, so ImportFile changes on OK and never on
    ''' Cancel.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ImportFile = OpenFileDialog1.FileName
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        ExportFile = SaveFileDialog1.FileName
    End Sub


    ''' <summary>
    ''' Reads the whole file node by node and ticks the check box of each known section element it
    ''' meets; comments and other elements are passed over. It returns True only if reading reaches
    ''' the end without an exception. Boxes ticked before a parse error stay ticked. The names here
    ''' must match the section names ExportParameters writes, or an exported file would come back
    ''' with sections unticked.
    ''' </summary>
    Private Function ConfigFileIsValid(ByVal FileName As String) As Boolean
        ' The reader is created outside the Try, so an exception from its constructor goes to the
        ' caller's handler and not to the Catch below.
        Dim r As XmlTextReader = New XmlTextReader(FileName)
        ' With no resolver, references to external DTDs or entities are not fetched while reading.
        r.XmlResolver = Nothing
        Dim xmlElement As String
        Try
            ' Read advances to the next node in document order and returns False at the end;
            ' malformed XML throws here and sends control to the Catch.
            While r.Read()
                Select Case r.NodeType
                    Case XmlNodeType.Comment
                    Case XmlNodeType.Element
                        xmlElement = r.Name
                        Select Case xmlElement
                            Case "Startup_Parameters"
                                CheckBox1.Checked = True
                            Case "Checks_Disk"
                                CheckBox2.Checked = True
                            Case "Checks_Event"
                                CheckBox3.Checked = True
                            Case "Checks_Service"
                                CheckBox4.Checked = True
                            Case "Checks_CPU"
                                CheckBox5.Checked = True
                            Case "Checks_Memory"
                                CheckBox6.Checked = True
                            Case "Checks_FileSystem"
                                ' The file-system section maps to chkFileCheck rather than a
                                ' numbered box, the same pairing ImportParameters and
                                ' ExportParameters use.
                                chkFileCheck.Checked = True
                            Case "Checks_Custom1"
                                CheckBox14.Checked = True
                            Case "General_Rules"
                                CheckBox7.Checked = True
                            Case "E-Mail_Notification"
                                CheckBox8.Checked = True
                            Case "LogFile_Notification"
                                CheckBox9.Checked = True
                            Case "NET_SEND_Notification"
                                CheckBox10.Checked = True
                            Case "SMSSender_Notification"
                                CheckBox12.Checked = True
                            Case "Script_Notification"
                                CheckBox13.Checked = True
                            Case "MSSQL_Logging"
                                CheckBox11.Checked = True
                        End Select
                End Select
            End While
            ' Releases the file before returning True; the Catch path closes it as well.
            r.Close()
            Return True
        Catch ex As Exception
            ' The user sees a short message while the full exception goes to TextFileLogging;
            ' returning False makes the caller switch back to export mode.
            MsgBox("Failed to load file", MsgBoxStyle.Exclamation, "Healthmonitor")
            TextFileLogging(ex.Message & vbNewLine & ex.ToString)
            r.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the text of the first element named ParameterName anywhere in the file, found with
    ''' the XPath //ParameterName, so nesting and element order do not matter. The file is loaded
    ''' and parsed again on every call. If the element is missing, SelectSingleNode gives Nothing
    ''' and reading InnerText throws. The Catch then shows a message and the function returns
    ''' Nothing, so the caller carries on with an empty value.
    ''' </summary>
    Private Function SearchParameter(ByVal FileName As String, ByVal ParameterName As String) As String
        Dim ConfigFile As New XmlDocument
        Dim ConfigNode As XmlNode
        Dim SearchQuery As String
        Try
            ConfigFile.XmlResolver = Nothing
            ConfigFile.Load(FileName)
            ' ParameterName goes into the XPath unchanged and must be a valid XML name; for
            ' example, DiskThreshold becomes //DiskThreshold.
            SearchQuery = "//" & ParameterName
            ConfigNode = ConfigFile.SelectSingleNode(SearchQuery)
            Return (ConfigNode.InnerText)
        Catch ex As Exception
            MsgBox("Failed importing parameter: " & ParameterName & vbNewLine & ex.ToString, MsgBoxStyle.Exclamation, "Healthmonitor")
        End Try
    End Function

    ''' <summary>
    ''' Gathers the text of every element named ParameterName, in document order, into a string
    ''' array. Each text is appended with a trailing semicolon, the last semicolon is cut off, and
    ''' the result is split again. For example, nodes C:\a and D:\b give C:\a;D:\b; then C:\a;D:\b,
    ''' and finally two entries. No matching node gives a zero-length array. On an exception, the
    ''' Catch reports it and the function returns Nothing.
    ''' </summary>
    Private Function SearchParameterArray(ByVal FileName As String, ByVal ParameterName As String) As String()
        Dim ConfigFile As XmlDocument
        Dim ConfigNode As XmlNode
        Dim SearchQuery As String
        Dim ConfigNodes As XmlNodeList
        Dim ParameterString As String
        Try
            ConfigFile = New XmlDocument
            ConfigFile.XmlResolver = Nothing
            ParameterString = ""
            ConfigFile.Load(FileName)
            SearchQuery = "//" & ParameterName
            ConfigNodes = ConfigFile.SelectNodes(SearchQuery)

            For Each ConfigNode In ConfigNodes
                ParameterString = ParameterString & ConfigNode.InnerText & ";"
            Next

            ' A single empty element still leaves ParameterString as one semicolon, which trims to
            ' an empty string and splits into one empty entry, not zero.
            If ParameterString <> "" Then
                ParameterString = ParameterString.Remove(ParameterString.Length - 1, 1)
                SearchParameterArray = ParameterString.Split(";"c)
            Else
                ' With a zero-length array, later uses of Length, such as the export loops, still
                ' work and simply write no elements.
                SearchParameterArray = Array.CreateInstance(GetType(String), 0)
            End If

        Catch ex As Exception
            MsgBox("Error importing parameter:" & ParameterName & " from " & FileName)
            TextFileLogging(Now & vbNewLine & ex.Message & vbNewLine & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Copies values from the file into Parameters, one section per ticked box, in the order
    ''' general, checks, notification and logging. A missing element shows a message and stores
    ''' Nothing, but the import goes on. A value that cannot be converted, for its Parameters member
    ''' or for the Integer counts, raises an exception that the Catch reports. Sections read before
    ''' that point keep their new values, and the settings form is not opened.
    ''' </summary>
    Private Function ImportParameters(ByVal fileName As String) As Boolean
        Dim x As Integer

        Try
            'General Parameters

            If CheckBox1.Checked = True Then
                ' Each value is found by name anywhere in the file; in an exported file these
                ' seven sit under Startup_Parameters.
                Parameters.RunOnStartup = SearchParameter(fileName, "RunOnStartup")
                Parameters.CheckUpdateOnStartup = SearchParameter(fileName, "CheckUpdateOnStartup")
                'Proxy
                Parameters.ProxyAuthenticated = SearchParameter(fileName, "ProxyAuthenticated")
                Parameters.ProxyAddress = SearchParameter(fileName, "ProxyAddress")
                Parameters.ProxyPort = SearchParameter(fileName, "ProxyPort")
                Parameters.ProxyUser = SearchParameter(fileName, "ProxyUser")
                Parameters.ProxyPassword = SearchParameter(fileName, "ProxyPassword")
            End If


            'Checks Parameters
            If CheckBox2.Checked = True Then
                'Disk
                Parameters.DiskThreshold = SearchParameter(fileName, "DiskThreshold")
                Parameters.DiskCheckTime = SearchParameter(fileName, "DiskCheckTime")
                Parameters.DiskCheckEnabled = SearchParameter(fileName, "DiskCheckEnabled")
                Parameters.DiskCheckType = SearchParameter(fileName, "DiskCheckType")
            End If

            If CheckBox3.Checked = True Then
                'Event
                Parameters.EventCheckEnabled = SearchParameter(fileName, "EventCheckEnabled")
                Parameters.EventFilterLogic = SearchParameter(fileName, "EventFilterLogic")
                ' The count is read first because it sizes the array. With 3, ReDim makes columns
                ' 0 to 2, and the loop decrements before each read, fetching indices 2, 1 and 0.
                ' With 0, ReDim gives an empty second dimension and the loop does not run.
                Parameters.EventFiltersNumber = SearchParameter(fileName, "EventFiltersNumber")
                x = Parameters.EventFiltersNumber
                ReDim Parameters.EventFilters(1, x - 1)
                Do While x > 0
                    x = x - 1
                    ' Rows 0 and 1 of column n come from EventFilters_0_n and EventFilters_1_n,
                    ' the names ExportParameters writes.
                    Parameters.EventFilters(0, x) = SearchParameter(fileName, "EventFilters_0_" & x)
                    Parameters.EventFilters(1, x) = SearchParameter(fileName, "EventFilters_1_" & x)
                Loop
            End If

            If CheckBox4.Checked = True Then
                'Service
                Parameters.ServiceCheckTime = SearchParameter(fileName, "ServiceCheckTime")
                Parameters.ServiceCheckEnabled = SearchParameter(fileName, "ServiceCheckEnabled")
                ' NumOfService is used as the highest index, not as a count: with 2, columns 2, 1
                ' and 0 are read. ServiceArray is not resized here, so it must already have at
                ' least NumOfService + 1 columns. Otherwise the assignment throws and the import
                ' stops in the Catch.
                Parameters.NumOfService = SearchParameter(fileName, "NumOfService")
                x = Parameters.NumOfService
                Do While x >= 0
                    Parameters.ServiceArray(1, x) = SearchParameter(fileName, "ServiceArray_1_" & x)
                    Parameters.ServiceArray(0, x) = SearchParameter(fileName, "ServiceArray_0_" & x)
                    x = x - 1
                Loop
            End If

            If CheckBox5.Checked = True Then
                'CPU
                Parameters.CPUThreshold = SearchParameter(fileName, "CPUThreshold")
                Parameters.CPUCheckTime = SearchParameter(fileName, "CPUCheckTime")
                Parameters.CPUCheckEnabled = SearchParameter(fileName, "CPUCheckEnabled")
                Parameters.CPUCheckType = SearchParameter(fileName, "CPUCheckType")
            End If

            If CheckBox6.Checked = True Then
                'Memory
                Parameters.MemoryThreshold = SearchParameter(fileName, "MemoryThreshold")
                Parameters.MemoryCheckTime = SearchParameter(fileName, "MemoryCheckTime")
                Parameters.MemoryCheckEnabled = SearchParameter(fileName, "MemoryCheckEnabled")
                Parameters.MemoryCheckType = SearchParameter(fileName, "MemoryCheckType")
            End If

            If chkFileCheck.Checked = True Then
                'File Check
                Parameters.FileCheckEnabled = SearchParameter(fileName, "FileCheckEnabled")
                Parameters.FileCheckAttributes = SearchParameter(fileName, "FileCheckAttributes")
                Parameters.FileCheckCreationTime = SearchParameter(fileName, "FileCheckCreationTime")
                Parameters.FileCheckDirectoryName = SearchParameter(fileName, "FileCheckDirectoryName")
                Parameters.FileCheckFileName = SearchParameter(fileName, "FileCheckFileName")
                Parameters.FileCheckLastAccess = SearchParameter(fileName, "FileCheckLastAccess")
                Parameters.FileCheckLastWrite = SearchParameter(fileName, "FileCheckLastWrite")
                Parameters.FileCheckSecurity = SearchParameter(fileName, "FileCheckSecurity")
                Parameters.FileCheckSize = SearchParameter(fileName, "FileCheckSize")
                Parameters.FileCheckIncludeSubdirectories = SearchParameter(fileName, "FileCheckIncludeSubdirectories")
                'Folders Array
                Parameters.FoldersArray = SearchParameterArray(fileName, "FoldersArray")
                'FilePatterns Array
                Parameters.FilePatternsArray = SearchParameterArray(fileName, "FilePatternsArray")
            End If

            If CheckBox14.Checked = True Then
                Parameters.CustomCheck1FileName = SearchParameter(fileName, "CustomCheck1FileName")
                Parameters.CustomCheck1Alias = SearchParameter(fileName, "CustomCheck1Alias")
                Parameters.CustomCheck1Time = SearchParameter(fileName, "CustomCheck1Time")
                Parameters.CustomCheck1Enabled = SearchParameter(fileName, "CustomCheck1Enabled")
            End If


            'Notification Parameters
            If CheckBox7.Checked = True Then
                'General Rule
                Parameters.NotificationRule = SearchParameter(fileName, "NotificationRule")
                Parameters.NotificationTimeOut = SearchParameter(fileName, "NotificationTimeOut")
            End If

            If CheckBox8.Checked = True Then
                'E-Mail
                Parameters.NotificationSMTP = SearchParameter(fileName, "NotificationSMTP")
                Parameters.NotificationSender = SearchParameter(fileName, "NotificationSender")
                Parameters.NotificationSenderName = SearchParameter(fileName, "NotificationSenderName")
                Parameters.NotificationReceiver = SearchParameter(fileName, "NotificationReceiver")
                Parameters.NotificationSMTPUsername = SearchParameter(fileName, "NotificationSMTPUsername")
                Parameters.NotificationSMTPPassword = SearchParameter(fileName, "NotificationSMTPPassword")
                Parameters.NotificationMailEnabled = SearchParameter(fileName, "NotificationMailEnabled")
                Parameters.NotificationSMTPAuthenticated = SearchParameter(fileName, "NotificationSMTPAuthenticated")
            End If

            If CheckBox9.Checked = True Then
                'LogFile
                Parameters.NotificationLogFile = SearchParameter(fileName, "NotificationLogFile")
                Parameters.NotificationLogFileEnabled = SearchParameter(fileName, "NotificationLogFileEnabled")
            End If

            If CheckBox10.Checked = True Then
                'NET SEND
                Parameters.NotificationNETSENDReceiver = SearchParameter(fileName, "NotificationNETSENDReceiver")
                Parameters.NotificationNETSENDEnabled = SearchParameter(fileName, "NotificationNETSENDEnabled")
            End If

            If CheckBox12.Checked = True Then
                'SMS
                Parameters.NotificationSMSReceiver = SearchParameter(fileName, "NotificationSMSReceiver")
                Parameters.NotificationSMSComPort = SearchParameter(fileName, "NotificationSMSComPort")
                Parameters.NotificationSMSEnabled = SearchParameter(fileName, "NotificationSMSEnabled")
            End If

            If CheckBox13.Checked = True Then
                'Script
                Parameters.NotificationScriptPath = SearchParameter(fileName, "NotificationScriptPath")
                Parameters.NotificationScriptEnabled = SearchParameter(fileName, "NotificationScriptEnabled")
            End If


            'Logging Parameters
            If CheckBox11.Checked = True Then
                Parameters.MSSQLEnabled = SearchParameter(fileName, "MSSQLEnabled")
                Parameters.MSSQLServerName = SearchParameter(fileName, "MSSQLServerName")
                Parameters.MSSQLDBName = SearchParameter(fileName, "MSSQLDBName")
                Parameters.MSSQLLogin = SearchParameter(fileName, "MSSQLLogin")
                Parameters.MSSQLPassword = SearchParameter(fileName, "MSSQLPassword")
            End If

            ' The hand-over happens only after every ticked section is read. A new SettingsFrm is
            ' created and shown with its Apply button enabled, and the form that
            ' Main.ImportExportForm refers to is closed.
            MsgBox("Import complete, please save the settings using Apply button", MsgBoxStyle.Information, "Healthmonitor")
            Main.SettingsForm = New SettingsFrm
            Main.SettingsForm.Show()
            Main.SettingsForm.ApplyButton.Enabled = True
            Main.ImportExportForm.Close()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Healthmonitor")
            TextFileLogging(ex.Message & vbNewLine & ex.Source & vbNewLine & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes an indented UTF-8 XML file whose Configuration root holds four group elements:
    ''' General_Parameters, Checks_Parameters, Notification_Parameters and Logging_Parameters. These
    ''' groups are written even when empty. Inside them, each ticked box adds one section element
    ''' with a child per value, using the names ConfigFileIsValid and ImportParameters look for, so
    ''' an exported file re-imports with the same boxes ticked. Each WriteStartElement has to be
    ''' matched by a WriteEndElement in the same branch, or later groups nest inside the wrong
    ''' parent.
    ''' </summary>
    Private Function ExportParameters(ByVal FileName As String) As Boolean
        Dim xmlWriter As XmlTextWriter
        Dim x As Integer
        Dim i As Integer
        Try
            'Beginning Document
            xmlWriter = New XmlTextWriter(FileName, System.Text.Encoding.UTF8)
            xmlWriter.Formatting = Formatting.Indented
            xmlWriter.Indentation = 2
            xmlWriter.IndentChar = Convert.ToChar(32)
            ' Passing True adds standalone="yes" to the XML declaration.
            xmlWriter.WriteStartDocument(True)
            ' The comment records Parameters.Release and the export time; ConfigFileIsValid skips
            ' comment nodes, so it has no effect on import.
            xmlWriter.WriteComment("Heathmonitor " & Parameters.Release & "    - Export Parameters File (" & Now() & ")")
            xmlWriter.WriteStartElement("Configuration")

            'Startup Parameters 
            xmlWriter.WriteStartElement("General_Parameters")
            ' Startup_Parameters nests inside General_Parameters, and the outer element is closed
            ' straight after, whether or not the box was ticked.
            If CheckBox1.Checked = True Then
                xmlWriter.WriteStartElement("Startup_Parameters")
                xmlWriter.WriteElementString("RunOnStartup", Parameters.RunOnStartup)
                xmlWriter.WriteElementString("CheckUpdateOnStartup", Parameters.CheckUpdateOnStartup)
                xmlWriter.WriteElementString("ProxyAuthenticated", Parameters.ProxyAuthenticated)
                xmlWriter.WriteElementString("ProxyAddress", Parameters.ProxyAddress)
                xmlWriter.WriteElementString("ProxyPort", Parameters.ProxyPort)
                xmlWriter.WriteElementString("ProxyUser", Parameters.ProxyUser)
                xmlWriter.WriteElementString("ProxyPassword", Parameters.ProxyPassword)
                xmlWriter.WriteEndElement()
            End If
            xmlWriter.WriteEndElement()


            'Checks Parameters 
            xmlWriter.WriteStartElement("Checks_Parameters")

            If CheckBox2.Checked = True Then
                xmlWriter.WriteStartElement("Checks_Disk")
                xmlWriter.WriteElementString("DiskThreshold", Parameters.DiskThreshold)
                xmlWriter.WriteElementString("DiskCheckTime", Parameters.DiskCheckTime)
                xmlWriter.WriteElementString("DiskCheckEnabled", Parameters.DiskCheckEnabled)
                xmlWriter.WriteElementString("DiskCheckType", Parameters.DiskCheckType)
                xmlWriter.WriteEndElement()
            End If

            If CheckBox3.Checked = True Then
                xmlWriter.WriteStartElement("Checks_Event")
                xmlWriter.WriteElementString("EventCheckEnabled", Parameters.EventCheckEnabled)
                xmlWriter.WriteElementString("EventFilterLogic", Parameters.EventFilterLogic)
                xmlWriter.WriteElementString("EventFiltersNumber", Parameters.EventFiltersNumber)
                ' Filters are written from the highest index down, so 3 writes indices 2, 1 and 0.
                ' The order does not matter on import, because each filter is found by name.
                x = Parameters.EventFiltersNumber
                Do While x > 0
                    x = x - 1
                    xmlWriter.WriteElementString("EventFilters_0_" & x, Parameters.EventFilters(0, x))
                    xmlWriter.WriteElementString("EventFilters_1_" & x, Parameters.EventFilters(1, x))
                Loop
                xmlWriter.WriteEndElement()
            End If

            If CheckBox4.Checked = True Then
                xmlWriter.WriteStartElement("Checks_Service")
                xmlWriter.WriteElementString("ServiceCheckTime", Parameters.ServiceCheckTime)
                xmlWriter.WriteElementString("ServiceCheckEnabled", Parameters.ServiceCheckEnabled)
                xmlWriter.WriteElementString("NumOfService", Parameters.NumOfService)
                ' As on import, NumOfService is the highest index, so NumOfService + 1 columns of
                ' ServiceArray are written; each column writes ServiceArray_1_n before
                ' ServiceArray_0_n.
                x = Parameters.NumOfService
                Do While x >= 0
                    xmlWriter.WriteElementString("ServiceArray_1_" & x, Parameters.ServiceArray(1, x))
                    xmlWriter.WriteElementString("ServiceArray_0_" & x, Parameters.ServiceArray(0, x))
                    x = x - 1
                Loop
                xmlWriter.WriteEndElement()
            End If

            If CheckBox5.Checked = True Then
                xmlWriter.WriteStartElement("Checks_CPU")
                xmlWriter.WriteElementString("CPUThreshold", Parameters.CPUThreshold)
                xmlWriter.WriteElementString("CPUCheckTime", Parameters.CPUCheckTime)
                xmlWriter.WriteElementString("CPUCheckEnabled", Parameters.CPUCheckEnabled)
                xmlWriter.WriteElementString("CPUCheckType", Parameters.CPUCheckType)
                xmlWriter.WriteEndElement()
            End If
            If CheckBox6.Checked = True Then
                xmlWriter.WriteStartElement("Checks_Memory")
                xmlWriter.WriteElementString("MemoryThreshold", Parameters.MemoryThreshold)
                xmlWriter.WriteElementString("MemoryCheckTime", Parameters.MemoryCheckTime)
                xmlWriter.WriteElementString("MemoryCheckEnabled", Parameters.MemoryCheckEnabled)
                xmlWriter.WriteElementString("MemoryCheckType", Parameters.MemoryCheckType)
                xmlWriter.WriteEndElement()
            End If

            If chkFileCheck.Checked = True Then
                xmlWriter.WriteStartElement("Checks_FileSystem")
                xmlWriter.WriteElementString("FileCheckEnabled", Parameters.FileCheckEnabled)
                xmlWriter.WriteElementString("FileCheckAttributes", Parameters.FileCheckAttributes)
                xmlWriter.WriteElementString("FileCheckCreationTime", Parameters.FileCheckCreationTime)
                xmlWriter.WriteElementString("FileCheckDirectoryName", Parameters.FileCheckDirectoryName)
                xmlWriter.WriteElementString("FileCheckFileName", Parameters.FileCheckFileName)
                xmlWriter.WriteElementString("FileCheckLastAccess", Parameters.FileCheckLastAccess)
                xmlWriter.WriteElementString("FileCheckLastWrite", Parameters.FileCheckLastWrite)
                xmlWriter.WriteElementString("FileCheckSecurity", Parameters.FileCheckSecurity)
                xmlWriter.WriteElementString("FileCheckSize", Parameters.FileCheckSize)
                xmlWriter.WriteElementString("FileCheckIncludeSubdirectories", Parameters.FileCheckIncludeSubdirectories)
                ' Each folder and each pattern becomes its own element under a shared name, and
                ' SearchParameterArray reads them back in this order. Both arrays must exist
                ' before export; an empty one writes nothing.
                For i = 0 To Parameters.FoldersArray.Length - 1
                    xmlWriter.WriteElementString("FoldersArray", Parameters.FoldersArray(i))
                Next
                For i = 0 To Parameters.FilePatternsArray.Length - 1
                    xmlWriter.WriteElementString("FilePatternsArray", Parameters.FilePatternsArray(i))
                Next
                xmlWriter.WriteEndElement()
            End If

            If CheckBox14.Checked = True Then
                xmlWriter.WriteStartElement("Checks_Custom1")
                xmlWriter.WriteElementString("CustomCheck1FileName", Parameters.CustomCheck1FileName)
                xmlWriter.WriteElementString("CustomCheck1Alias", Parameters.CustomCheck1Alias)
                ' Enabled is written before Time here, the reverse of the import order, which
                ' makes no difference since values are looked up by name.
                xmlWriter.WriteElementString("CustomCheck1Enabled", Parameters.CustomCheck1Enabled)
                xmlWriter.WriteElementString("CustomCheck1Time", Parameters.CustomCheck1Time)
                xmlWriter.WriteEndElement()
            End If
            xmlWriter.WriteEndElement() 'End Checks Parameters


            'Notification Parameters
            xmlWriter.WriteStartElement("Notification_Parameters")
            If CheckBox7.Checked = True Then
                xmlWriter.WriteStartElement("General_Rules")
                xmlWriter.WriteElementString("NotificationRule", Parameters.NotificationRule)
                xmlWriter.WriteElementString("NotificationTimeOut", Parameters.NotificationTimeOut)
                xmlWriter.WriteEndElement()
            End If
            If CheckBox8.Checked = True Then
                xmlWriter.WriteStartElement("E-Mail_Notification")
                xmlWriter.WriteElementString("NotificationSMTP", Parameters.NotificationSMTP)
                xmlWriter.WriteElementString("NotificationSender", Parameters.NotificationSender)
                xmlWriter.WriteElementString("NotificationSenderName", Parameters.NotificationSenderName)
                xmlWriter.WriteElementString("NotificationReceiver", Parameters.NotificationReceiver)
                xmlWriter.WriteElementString("NotificationSMTPUsername", Parameters.NotificationSMTPUsername)
                xmlWriter.WriteElementString("NotificationSMTPPassword", Parameters.NotificationSMTPPassword)
                xmlWriter.WriteElementString("NotificationMailEnabled", Parameters.NotificationMailEnabled)
                xmlWriter.WriteElementString("NotificationSMTPAuthenticated", Parameters.NotificationSMTPAuthenticated)
                xmlWriter.WriteEndElement()
            End If

            If CheckBox9.Checked = True Then
                xmlWriter.WriteStartElement("LogFile_Notification")
                xmlWriter.WriteElementString("NotificationLogFile", Parameters.NotificationLogFile)
                xmlWriter.WriteElementString("NotificationLogFileEnabled", Parameters.NotificationLogFileEnabled)
                xmlWriter.WriteEndElement()
            End If
            If CheckBox10.Checked = True Then
                xmlWriter.WriteStartElement("NET_SEND_Notification")
                xmlWriter.WriteElementString("NotificationNETSENDReceiver", Parameters.NotificationNETSENDReceiver)
                xmlWriter.WriteElementString("NotificationNETSENDEnabled", Parameters.NotificationNETSENDEnabled)
                xmlWriter.WriteEndElement()
            End If

            If CheckBox12.Checked = True Then
                xmlWriter.WriteStartElement("SMSSender_Notification")
                xmlWriter.WriteElementString("NotificationSMSReceiver", Parameters.NotificationSMSReceiver)
                xmlWriter.WriteElementString("NotificationSMSComPort", Parameters.NotificationSMSComPort)
                xmlWriter.WriteElementString("NotificationSMSEnabled", Parameters.NotificationSMSEnabled)
                xmlWriter.WriteEndElement()
            End If

            If CheckBox13.Checked = True Then
                xmlWriter.WriteStartElement("Script_Notification")
                xmlWriter.WriteElementString("NotificationScriptPath", Parameters.NotificationScriptPath)
                xmlWriter.WriteElementString("NotificationScriptEnabled", Parameters.NotificationScriptEnabled)
                xmlWriter.WriteEndElement()
            End If

            xmlWriter.WriteEndElement() 'End Notification Parameters

            'Logging
            xmlWriter.WriteStartElement("Logging_Parameters")
            If CheckBox11.Checked = True Then
                xmlWriter.WriteStartElement("MSSQL_Logging")
                xmlWriter.WriteElementString("MSSQLEnabled", Parameters.MSSQLEnabled)
                xmlWriter.WriteElementString("MSSQLServerName", Parameters.MSSQLServerName)
                xmlWriter.WriteElementString("MSSQLDBName", Parameters.MSSQLDBName)
                xmlWriter.WriteElementString("MSSQLLogin", Parameters.MSSQLLogin)
                xmlWriter.WriteElementString("MSSQLPassword", Parameters.MSSQLPassword)
                xmlWriter.WriteEndElement()
            End If
            xmlWriter.WriteEndElement() 'End Logging Parameters

            'End Document
            xmlWriter.WriteEndElement() 'End Configuration
            ' WriteEndDocument closes any elements still open, and Close flushes the output and
            ' releases the file.
            xmlWriter.WriteEndDocument()
            xmlWriter.Close()

            MsgBox("Export complete", MsgBoxStyle.Information, "Healthmonitor")
            ' The form closes only after a successful export; on failure it stays open, with
            ' ExportFile still set.
            Me.Close()
        Catch ex As Exception
            ' The file is closed, so it is not left locked.
            If xmlWriter IsNot Nothing Then xmlWriter.Close()
            ' The full exception is shown; if the writer had been created, the partly written file
            ' stays on disk.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Healthmonitor")
        End Try

    End Function

End Class
