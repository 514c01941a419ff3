' Writes monitoring check results into seven SQL Server tables and creates or repairs the database
' that holds them. The caller sets the server, login, password and database properties, then calls
' TestConnection, which checks the login and, after a Yes/No prompt, creates a missing database
' with all tables or adds any single missing table through UpdateSchema. StartConn gives each of
' seven connections the same connection string, one connection per Log_ method and table. Each
' Log_ method checks string lengths, strips single quotes and runs a parameterized INSERT stamped
' with the server's GETDATE(). Caught errors go to LastLog, which ErrorLog exposes, and most are
' also passed to TextFileLogging; StopConn closes the seven connections.
Imports System.Data.SqlClient

Public Class MSSQLLogging

    'SQL Table creation queries
    Const SQLCreate_CheckCPUTable = "CREATE TABLE [dbo].[CheckCPU] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [WMIComputerName] [nvarchar] (64) NOT NULL , [WMILoadPercentage] [int] NOT NULL , [CheckType] [nvarchar] (25) NOT NULL , [CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
    Const SQLCreate_CheckDiskTable = "CREATE TABLE [dbo].[CheckDisk] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [nvarchar] (64) NOT NULL ,[WMIDeviceID] [nvarchar] (2) NOT NULL ,[WMIFreeSpace] [nvarchar] (50) NOT NULL ,[WMISize] [nvarchar] (50) NOT NULL ,[WMIPercentage] [int] NOT NULL ,[CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
    ''' <summary>
    ''' In this table WMIComputerName and WMITimeGenerated are fixed-width char columns, so SQL
    ''' Server pads shorter values with trailing spaces. WMIMessage is the only column in all seven
    ''' tables that allows NULL.
    ''' </summary>
    Const SQLCreate_CheckEventTable = "CREATE TABLE [dbo].[CheckEvent] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [char] (64) NOT NULL ,[WMILogFile] [nvarchar] (25) NOT NULL ,[WMIRecordNumber] [int] NOT NULL ,[WMIType] [nvarchar] (50) NOT NULL ,[WMITimeGenerated] [char] (25) NOT NULL ,[WMISourceName] [nvarchar] (255) NOT NULL ,[WMICategorystring] [nvarchar] (255) NOT NULL ,[WMIEventCode] [int] NOT NULL ,[WMIUser] [nvarchar] (50) NOT NULL ,[WMIMessage] [nvarchar] (1024) NULL ,[CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
    Const SQLCreate_CheckMemoryTable = "CREATE TABLE [dbo].[CheckMemory] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [nvarchar] (64) NOT NULL ,[WMIFreePhisicalMemory] [nvarchar] (15)  NOT NULL ,[WMIPercentage] [int] NOT NULL ,[CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
    Const SQLCreate_CheckServiceTable = "CREATE TABLE [dbo].[CheckService] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [nvarchar] (64) NOT NULL ,[ServiceName] [nvarchar] (100) NOT NULL ,[ServiceStatus] [nvarchar] (10) NOT NULL ,[CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
    Const SQLCreate_CheckFileSystemTable = "CREATE TABLE [dbo].[CheckFileSystem] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [WMIComputerName] [nvarchar] (64) NOT NULL , [ChangeType] [nvarchar] (25) NOT NULL , [FilePath] [nvarchar] (255) NOT NULL , [CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
    Const SQLCreate_CheckCustomTable = "CREATE TABLE [dbo].[CheckCustom] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [WMIComputerName] [nvarchar] (64) NOT NULL , [CheckAlias] [nvarchar] (25) NOT NULL , [CheckValue] [nvarchar] (255) NOT NULL , [CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"

    'Config
    Private Priv_SQLServerName As String = ""
    ''' <summary>
    ''' The database name is not part of the connection string. It is inserted into each query
    ''' through QuoteDBName, either as a USE statement or as the first part of a three-part table
    ''' name. A new value therefore affects the next query without reopening any connection.
    ''' </summary>
    Private Priv_Database As String = ""
    ''' <summary>
    ''' TestConnection treats an empty login or server name as "Missing parameters". An empty
    ''' password is passed to the builder as it is.
    ''' </summary>
    Private Priv_Login As String = ""
    Private Priv_Password As String = ""

    'SQL Objects
    ''' <summary>
    ''' One connection per Log_ method, named after its table.
    ''' </summary>
    Private SQLConnCPU As New SqlConnection
    ''' <summary>
    ''' These connections are created without a connection string. StartConn assigns one to each.
    ''' Each Log_ method also opens its own connection if it is not open, so a closed connection is
    ''' retried on the next call.
    ''' </summary>
    Private SQLConnDisk As New SqlConnection
    Private SQLConnEvent As New SqlConnection
    Private SQLConnMemory As New SqlConnection
    Private SQLConnService As New SqlConnection
    Private SQLConnFileSystem As New SqlConnection
    Private SQLConnCustom As New SqlConnection

    'Last Error
    Private LastLog As String = ""

#Region "Query helpers"

    'Quote a database name for use in a query
    Private Function QuoteDBName(ByVal Name As String) As String
        ' Wraps the name in brackets and doubles any closing bracket inside it, so the whole name
        ' stays one identifier. Example: my]db becomes [my]]db].
        Return "[" & Replace(Name, "]", "]]") & "]"
    End Function

    'Build the connection string
    Private Function BuildConnString() As String
        ' Sets only the user, password and server. No initial catalog is set, so a new session
        ' starts in the login's default database, and every query here must name the target
        ' database itself.
        Dim Builder As New SqlConnectionStringBuilder
        ' If(x, "") turns a property that was set to Nothing into an empty string before it
        ' reaches the builder.
        Builder.UserID = If(Priv_Login, "")
        Builder.Password = If(Priv_Password, "")
        Builder.DataSource = If(Priv_SQLServerName, "")
        Return Builder.ConnectionString
    End Function

#End Region

#Region "Database setup APIs"

    'Create Database 
    Private Sub CreateDB(ByVal SQLConn As SqlConnection, ByVal database_name As String)
        ' The connection must already be open. TestConnection calls this right after
        ' CheckDBExistance has failed, and that method leaves the connection open when it fails.
        Dim SQL As String = "CREATE DATABASE " & QuoteDBName(database_name)
        Dim SQLCmd As New SqlCommand(SQL, SQLConn)
        Try
            SQLCmd.ExecuteNonQuery()
            ' Only SqlException is caught here. The success and failure message boxes are the only
            ' feedback, and TestConnection does not look at the outcome.
            MsgBox("Database created succesfully !", MsgBoxStyle.Information, "Healthmonitor")
        Catch e As SqlException
            MsgBox("Create Database fail" & vbCrLf & e.Message, MsgBoxStyle.Critical, "HealthMonitor Interface")
            LastLog = e.ToString
        End Try
    End Sub

    'Create DB Structure
    Private Sub CreateTableSchema(ByVal SQLConn As SqlConnection, ByVal database_name As String)

        Dim SQLCmd As New SqlCommand
        Dim Sql As String

        ' TestConnection passes an already open connection. This check also lets the method work
        ' on a closed one.
        If SQLConn.State <> ConnectionState.Open Then
            SQLConn.Open()
        End If

        'Use Database
        Sql = "USE " & QuoteDBName(database_name)
        ' USE changes the session's current database, so the following CREATE TABLE [dbo].… batch
        ' lands in the named database. If USE fails, the error is shown and the batch still runs,
        ' in whatever database the session is using.
        Try
            SQLCmd.Connection = SQLConn
            SQLCmd.CommandText = Sql
            SQLCmd.ExecuteNonQuery()
        Catch e As SqlException
            MsgBox("Use database fail" & vbCrLf & e.Message, vbCritical, "HealthMonitor Interface")
            LastLog = e.ToString
        End Try

        'Then Create structure
        Sql = SQLCreate_CheckCPUTable

        ' These five lines repeat the text of the matching SQLCreate_ constants, so a column
        ' change has to be made in both places. The statements are joined with semicolons into one
        ' batch.
        Sql += "; CREATE TABLE [dbo].[CheckDisk] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [nvarchar] (64) NOT NULL ,[WMIDeviceID] [nvarchar] (2) NOT NULL ,[WMIFreeSpace] [nvarchar] (50) NOT NULL ,[WMISize] [nvarchar] (50) NOT NULL ,[WMIPercentage] [int] NOT NULL ,[CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
        Sql += "; CREATE TABLE [dbo].[CheckEvent] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [char] (64) NOT NULL ,[WMILogFile] [nvarchar] (25) NOT NULL ,[WMIRecordNumber] [int] NOT NULL ,[WMIType] [nvarchar] (50) NOT NULL ,[WMITimeGenerated] [char] (25) NOT NULL ,[WMISourceName] [nvarchar] (255) NOT NULL ,[WMICategorystring] [nvarchar] (255) NOT NULL ,[WMIEventCode] [int] NOT NULL ,[WMIUser] [nvarchar] (50) NOT NULL ,[WMIMessage] [nvarchar] (1024) NULL ,[CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
        Sql += "; CREATE TABLE [dbo].[CheckMemory] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [nvarchar] (64) NOT NULL ,[WMIFreePhisicalMemory] [nvarchar] (15)  NOT NULL ,[WMIPercentage] [int] NOT NULL ,[CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
        Sql += "; CREATE TABLE [dbo].[CheckService] ([ID] [int] IDENTITY (1, 1) NOT NULL ,[WMIComputerName] [nvarchar] (64) NOT NULL ,[ServiceName] [nvarchar] (100) NOT NULL ,[ServiceStatus] [nvarchar] (10) NOT NULL ,[CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
        Sql += "; CREATE TABLE [dbo].[CheckCustom] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [WMIComputerName] [nvarchar] (64) NOT NULL , [CheckAlias] [nvarchar] (25) NOT NULL , [CheckValue] [nvarchar] (255) NOT NULL , [CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"
        Sql += "; CREATE TABLE [dbo].[CheckFileSystem] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [WMIComputerName] [nvarchar] (64) NOT NULL , [ChangeType] [nvarchar] (25) NOT NULL , [FilePath] [nvarchar] (255) NOT NULL , [CheckResult] [nvarchar] (10) NOT NULL, [CheckDate] [datetime] NOT NULL ) ON [PRIMARY]"

        Try
            SQLCmd.Connection = SQLConn
            SQLCmd.CommandText = Sql
            ' The six tables are created by a single ExecuteNonQuery, so the batch gives one
            ' success message or one failure message.
            SQLCmd.ExecuteNonQuery()
            MsgBox("DB structures created succesfully !", MsgBoxStyle.Information, "Healthmonitor")
        Catch e As SqlException
            MsgBox("Failed to create DB Structure" & vbCrLf & e.Message, vbCritical, "HealthMonitor Interface")
            LastLog = e.ToString
        End Try

    End Sub


#End Region

#Region "Database Checks"

    'DBExists
    Private Function CheckDBExistance(ByVal SQLConn As SqlConnection) As Boolean

        Dim SQLCmd As New SqlCommand
        Dim Sql As String

        ' Exit Function with no value returns False, the Boolean default, so TestConnection treats
        ' a missing name as a database that does not exist.
        If Priv_Database = "" Then
            MsgBox("Missing database name")
            Exit Function
        End If

        Try

            ' USE raises an error when the database does not exist or the login cannot open it.
            ' The catch below turns every exception into False, so these cases cannot be told
            ' apart.
            Sql = "USE " & QuoteDBName(Priv_Database)
            SQLCmd.Connection = SQLConn
            SQLCmd.CommandText = Sql

            SQLCmd.ExecuteNonQuery()

            ' The connection is closed only when the check succeeds. On failure it stays open, and
            ' CreateDB needs it open. On success, CheckIfDBNeedUpdate has to reopen it.
            SQLConn.Close()

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    'Check if DB schema need to be updated
    Private Sub CheckIfDBNeedUpdate(ByVal SQLConn As SqlConnection)

        Dim SQLCmd As New SqlCommand
        Dim SQLRead As SqlDataReader

        Try

            'Open the SQL Connection
            If SQLConn.State <> ConnectionState.Open Then
                SQLConn.Open()
            End If

            'Exec SQL Query
            SQLCmd.Connection = SQLConn

            'check if CheckCPU exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckCPU'"
            ' SELECT count(*) always returns one row. NUM is 1 when sysobjects in the named
            ' database has an object called CheckCPU, and 0 when it has none.
            SQLRead = SQLCmd.ExecuteReader()
            ' The reader is closed before UpdateSchema runs its own command, because a connection
            ' cannot run another command while a reader on it is open. When NUM is not 1, the user
            ' is prompted to add the CheckCPU table. The same pattern repeats for each of the next
            ' six tables.
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckCPU Table")

            'check if CheckDisk exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckDisk'"
            SQLRead = SQLCmd.ExecuteReader()
            ' Each query repeats the USE because the connection was just reopened after
            ' CheckDBExistance closed it, and a reopened session starts in the login's default
            ' database.
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckDisk Table")

            'check if CheckEvent exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckEvent'"
            SQLRead = SQLCmd.ExecuteReader()
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckEvent Table")

            'check if CheckMemory exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckMemory'"
            SQLRead = SQLCmd.ExecuteReader()
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckMemory Table")

            'check if CheckService exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckService'"
            SQLRead = SQLCmd.ExecuteReader()
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckService Table")

            'check if CheckFileSystem exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckFileSystem'"
            SQLRead = SQLCmd.ExecuteReader()
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckFileSystem Table")

            'check if CheckCustom exist
            SQLCmd.CommandText = "USE " & QuoteDBName(Priv_Database) & "; SELECT count(*) AS NUM FROM [sysobjects] WHERE name='CheckCustom'"
            SQLRead = SQLCmd.ExecuteReader()
            ' If UpdateSchema closed the connection after an error, the next ExecuteReader throws.
            ' The catch below then records it, and the remaining checks are skipped for this call.
            If SQLRead.Read() And SQLRead.Item("NUM") = 1 Then SQLRead.Close() Else SQLRead.Close() : UpdateSchema(SQLConn, "Missing CheckCustom Table")

        Catch ex As Exception
            LastLog = ex.ToString
        End Try
    End Sub

#End Region

#Region "Logging Functions"

    'Update the database schema
    Private Sub UpdateSchema(ByVal SQLConn As SqlConnection, ByVal Action As String)

        Dim SQLCmd As New SqlCommand
        Dim Sql As String

        Try
            'Open the SQL Connection
            If SQLConn.State <> ConnectionState.Open Then SQLConn.Open()

            'Build the Query
            Sql = "USE " & QuoteDBName(Priv_Database) & "; "

            'Ask to update the database schema
            If (MsgBox("Your DB schema need to be updated (" & Action & "), do you want to do it now ?", vbYesNo, "Healthmonitor") = vbYes) Then

                ' Action must exactly match one of these labels, which are the messages
                ' CheckIfDBNeedUpdate passes. An unmatched Action falls to Case Else and leaves
                ' only the USE statement, which still runs.
                Select Case Action

                    Case "Missing CheckCPU Table"
                        Sql = Sql & SQLCreate_CheckCPUTable

                    Case "Missing CheckDisk Table"
                        Sql = Sql & SQLCreate_CheckDiskTable

                    Case "Missing CheckEvent Table"
                        Sql = Sql & SQLCreate_CheckEventTable

                    Case "Missing CheckMemory Table"
                        Sql = Sql & SQLCreate_CheckMemoryTable

                    Case "Missing CheckService Table"
                        Sql = Sql & SQLCreate_CheckServiceTable

                    Case "Missing CheckFileSystem Table"
                        Sql = Sql & SQLCreate_CheckFileSystemTable

                    Case "Missing CheckCustom Table"
                        Sql = Sql & SQLCreate_CheckCustomTable

                    Case Else
                        'Do nothin
                End Select

                'Exec SQL Query
                SQLCmd.Connection = SQLConn
                SQLCmd.CommandText = Sql
                ' This runs only after the user answers Yes. On No, nothing runs and nothing is
                ' logged, so the same prompt appears on the next TestConnection.
                SQLCmd.ExecuteNonQuery()

                'Log !
                Call TextFileLogging(Now & vbCrLf & "Update DB schema..." & vbCrLf & "Action: " & Action & vbCrLf & Sql & vbCrLf & "-----------------")

            End If

        Catch ex As Exception
            ' The connection is closed on error. CheckIfDBNeedUpdate does not reopen it between
            ' its checks, so a failure here also stops the remaining table checks.
            If SQLConn.State = ConnectionState.Open Then
                SQLConn.Close()
            End If

            'Log !
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")

        End Try

    End Sub


#End Region

#Region "Public API"

    'Set the SQL Server Name
    Public Property SQLServerName() As String
        Get
            SQLServerName = Priv_SQLServerName
        End Get
        Set(ByVal value As String)
            ' The setters only store the value. The connection string is built only in StartConn
            ' and TestConnection, so connections that are already open keep the old server, login
            ' and password.
            Priv_SQLServerName = value
        End Set
    End Property

    'Set the SQL User Login
    Public Property Login() As String
        Get
            Login = Priv_Login
        End Get
        Set(ByVal value As String)
            Priv_Login = value
        End Set
    End Property

    'Set the SQL User Password
    Public Property Password() As String
        Get
            Password = Priv_Password
        End Get
        Set(ByVal value As String)
            Priv_Password = value
        End Set
    End Property

    'Set the BDD Name
    Public Property Database() As String
        Get
            Database = Priv_Database
        End Get
        Set(ByVal value As String)
            ' Unlike the other settings, this takes effect on the next Log_ call even while the
            ' connections are open, because each INSERT reads Priv_Database when it is built.
            Priv_Database = value
        End Set
    End Property

    'Public ConnStatus ReadOnly Property
    Public ReadOnly Property ConnStatus() As String
        Get
            ' Reflects SQLConnCPU only, the connection used by Log_CheckCPU. The other six
            ' connections can be in a different state.
            ConnStatus = SQLConnCPU.State.ToString()
        End Get
    End Property

    'Public ErrorLog ReadOnly Property
    Public ReadOnly Property ErrorLog() As String
        Get
            ' Returns the full ToString of the last caught exception. It is empty until the first
            ' failure, and a later success never clears it.
            ErrorLog = LastLog
        End Get
    End Property

    'Test if we can connect to a DB
    Public Function TestConnection() As String

        ' TestConnection uses its own connection, separate from the seven logging connections, and
        ' closes it on every path that returns normally.
        Dim SQLConn As New SqlConnection

        Try

            ' The database name is not checked here. An empty name is caught later by
            ' CheckDBExistance, which then leads to the create prompt.
            If Priv_SQLServerName = "" Or Priv_Login = "" Then
                TestConnection = "Missing parameters"
                Exit Function
            End If

            'Conn string
            SQLConn.ConnectionString = BuildConnString()

            'Open Connection
            SQLConn.Open()

            'Check if BDD exist
            If Not CheckDBExistance(SQLConn) Then
                ' CreateDB and CreateTableSchema report failures through message boxes and LastLog
                ' instead of exceptions, so this branch returns "OK" whether or not they
                ' succeeded.
                If MsgBox("Database doesn't exist, do you want to create it now ?", vbYesNo, "Healthmonitor") = vbYes Then
                    CreateDB(SQLConn, Priv_Database)
                    CreateTableSchema(SQLConn, Priv_Database)
                    SQLConn.Close()
                    TestConnection = "OK"
                    Exit Function
                Else
                    SQLConn.Close()
                    TestConnection = "Database doesn't exist"
                    Exit Function
                End If
            Else

                'Check if we need to update the DB Schema (new tables not yet created)
                CheckIfDBNeedUpdate(SQLConn)

                'All is Good !
                SQLConn.Close()
                ' The four possible results are "Missing parameters", "OK", "Database doesn't
                ' exist" and "Connection failed".
                TestConnection = "OK"
            End If

        Catch ex As SqlException
            ' Only SqlException is caught. Other exceptions, such as InvalidOperationException
            ' from a command on a closed connection, reach the caller.
            LastLog = ex.ToString
            TestConnection = "Connection failed"
            Exit Function
        End Try

    End Function

    'Open the DB Connections
    Public Sub StartConn()

        Dim ConnString As String

        ' Calling StartConn again while SQLConnCPU is open fails at the first ConnectionString
        ' assignment, because the string cannot change on an open connection. That error is
        ' logged, and nothing else changes.
        Try

            'Conn string
            ConnString = BuildConnString()

            'Set and open the connections
            SQLConnCPU.ConnectionString = ConnString
            ' The connections are opened in a fixed order. If one Open fails, the catch skips the
            ' rest, so the later connections keep an empty connection string, and their Log_
            ' methods fail when they try to open them.
            SQLConnCPU.Open()
            SQLConnDisk.ConnectionString = ConnString
            SQLConnDisk.Open()
            SQLConnEvent.ConnectionString = ConnString
            SQLConnEvent.Open()
            SQLConnMemory.ConnectionString = ConnString
            SQLConnMemory.Open()
            SQLConnService.ConnectionString = ConnString
            SQLConnService.Open()
            SQLConnFileSystem.ConnectionString = ConnString
            SQLConnFileSystem.Open()
            SQLConnCustom.ConnectionString = ConnString
            SQLConnCustom.Open()

        Catch ex As Exception
            ' The error goes to both the text log and LastLog, so ErrorLog shows it even though
            ' StartConn returns nothing.
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try
    End Sub

    'Close the DB Connections
    Public Sub StopConn()
        Try
            ' Calling Close on an already closed SqlConnection does nothing, so StopConn can be
            ' called more than once. An exception stops the remaining closes.
            SQLConnCPU.Close()
            SQLConnDisk.Close()
            SQLConnEvent.Close()
            SQLConnMemory.Close()
            SQLConnService.Close()
            SQLConnFileSystem.Close()
            SQLConnCustom.Close()
        Catch ex As Exception
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try
    End Sub

#End Region

#Region "Healthmonitor checks APIs"

    ''' <summary>
    ''' Each Log_ method follows the same path: check lengths, strip quotes, add parameters, open
    ''' its own connection if needed, and run one INSERT. Every failure is caught, so callers never
    ''' see an exception, and a rejected parameter leaves LastLog unchanged.
    ''' </summary>
    Public Sub Log_CheckCPU(ByVal WMIComputerName As String, ByVal WMILoadPercentage As Integer, ByVal CheckType As String, ByVal CheckResult As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            ' The length is checked before quotes are removed, and removal only shortens the
            ' value. For example, O'Brien has 7 characters, passes the 64 limit, and is stored as
            ' OBrien.
            WMIComputerName = Replace(WMIComputerName, "'", "")

            ' A string parameter that is Nothing also fails the = "" test, because VB compares
            ' Nothing to an empty string as equal, so it is rejected here.
            If CheckType = "" Or Len(CheckType) > 25 Then TextFileLogging(Now & vbCrLf & "CheckType parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckType = Replace(CheckType, "'", "")

            If CheckResult = "" Or Len(CheckResult) > 10 Then TextFileLogging(Now & vbCrLf & "CheckResult parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckResult = Replace(CheckResult, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckCPU]([WMIComputerName], [WMILoadPercentage], [CheckType], [CheckResult], [CheckDate]) VALUES(@WMIComputerName, @WMILoadPercentage, @CheckType, @CheckResult, GETDATE() )"
            ' AddWithValue takes the SQL type from the .NET value, so String becomes nvarchar and
            ' Integer becomes int. The parameter names must match the @ names in Query.
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            ' Integer parameters are not range-checked. Any Integer value is accepted, including
            ' negatives and values above 100.
            SQLCmd.Parameters.AddWithValue("@WMILoadPercentage", WMILoadPercentage)
            SQLCmd.Parameters.AddWithValue("@CheckType", CheckType)
            SQLCmd.Parameters.AddWithValue("@CheckResult", CheckResult)

            'Open the SQL Connection
            If SQLConnCPU.State <> ConnectionState.Open Then SQLConnCPU.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnCPU
            SQLCmd.CommandText = Query
            ' A new SqlCommand is built on every call, so parameters from one call never carry
            ' over to the next. The row's CheckDate is the server's clock at insert time.
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            ' The error is written with the time, message and stack trace, and LastLog is
            ' overwritten.
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

    Public Sub Log_CheckDisk(ByVal WMIComputerName As String, ByVal WMIDeviceID As String, ByVal WMIFreeSpace As String, ByVal WMISize As String, ByVal WMIPercentage As Integer, ByVal CheckResult As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIComputerName = Replace(WMIComputerName, "'", "")

            ' The limit of 2 matches the nvarchar(2) column, for example C:. This is the only
            ' rejection message that includes the rejected value.
            If WMIDeviceID = "" Or Len(WMIDeviceID) > 2 Then TextFileLogging(Now & vbCrLf & "WMIDeviceID (" & WMIDeviceID & ") parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIDeviceID = Replace(WMIDeviceID, "'", "")

            If WMIFreeSpace = "" Or Len(WMIFreeSpace) > 50 Then TextFileLogging(Now & vbCrLf & "WMIFreeSpace parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            ' Free space and size are stored as text, so any string of up to 50 characters passes,
            ' numeric or not.
            WMIFreeSpace = Replace(WMIFreeSpace, "'", "")

            If WMISize = "" Or Len(WMISize) > 50 Then TextFileLogging(Now & vbCrLf & "WMISize parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMISize = Replace(WMISize, "'", "")

            If CheckResult = "" Or Len(CheckResult) > 10 Then TextFileLogging(Now & vbCrLf & "CheckResult parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckResult = Replace(CheckResult, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckDisk]([WMIComputerName], [WMIDeviceID], [WMIFreeSpace], [WMISize], [WMIPercentage], [CheckResult], [CheckDate]) VALUES(@WMIComputerName, @WMIDeviceID, @WMIFreeSpace, @WMISize, @WMIPercentage, @CheckResult, GETDATE() )"
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            SQLCmd.Parameters.AddWithValue("@WMIDeviceID", WMIDeviceID)
            SQLCmd.Parameters.AddWithValue("@WMIFreeSpace", WMIFreeSpace)
            SQLCmd.Parameters.AddWithValue("@WMISize", WMISize)
            ' The percentage is the only numeric column in this table.
            SQLCmd.Parameters.AddWithValue("@WMIPercentage", WMIPercentage)
            SQLCmd.Parameters.AddWithValue("@CheckResult", CheckResult)

            'Open the SQL Connection
            If SQLConnDisk.State <> ConnectionState.Open Then SQLConnDisk.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnDisk
            SQLCmd.CommandText = Query
            ' The insert uses SQLConnDisk, so a failure on another table's connection does not
            ' affect this one.
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

    Public Sub Log_CheckEvent(ByVal WMIComputerName As String, ByVal WMILogFile As String, ByVal WMIRecordNumber As Integer, ByVal WMIType As String, ByVal WMITimeGenerated As String, ByVal WMISourceName As String, ByVal WMICategoryString As String, ByVal WMIEventCode As Integer, ByVal WMIUser As String, ByVal WMIMessage As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIComputerName = Replace(WMIComputerName, "'", "")

            ' The limits on this table's parameters match the column widths only in part.
            ' WMISourceName and WMICategoryString are limited to 50 characters, while their
            ' columns allow 255.
            If WMILogFile = "" Or Len(WMILogFile) > 25 Then TextFileLogging(Now & vbCrLf & "WMILogFile parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMILogFile = Replace(WMILogFile, "'", "")

            If WMIType = "" Or Len(WMIType) > 50 Then TextFileLogging(Now & vbCrLf & "WMIType parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIType = Replace(WMIType, "'", "")

            If WMITimeGenerated = "" Or Len(WMITimeGenerated) > 25 Then TextFileLogging(Now & vbCrLf & "WMITimeGenerated parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMITimeGenerated = Replace(WMITimeGenerated, "'", "")

            If WMIType = "" Or Len(WMIType) > 50 Then TextFileLogging(Now & vbCrLf & "WMIType parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMISourceName = Replace(WMISourceName, "'", "")

            If WMISourceName = "" Or Len(WMISourceName) > 50 Then TextFileLogging(Now & vbCrLf & "WMISourceName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMISourceName = Replace(WMISourceName, "'", "")

            If WMICategoryString = "" Or Len(WMICategoryString) > 50 Then TextFileLogging(Now & vbCrLf & "WMICategoryString parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMICategoryString = Replace(WMICategoryString, "'", "")

            If WMIUser = "" Or Len(WMIUser) > 50 Then TextFileLogging(Now & vbCrLf & "WMIUser parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIUser = Replace(WMIUser, "'", "")

            ' WMIMessage has no length check, and an empty message is accepted. It is the only
            ' string parameter here that is not required.
            WMIMessage = Replace(WMIMessage, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckEvent]([WMILogFile], [WMIRecordNumber], [WMIType], [WMITimeGenerated], [WMISourceName], [WMICategorystring], [WMIEventCode], [WMIUser], [WMIComputerName], [WMIMessage], [CheckDate]) VALUES(@WMILogFile, @WMIRecordNumber, @WMIType, @WMITimeGenerated, @WMISourceName, @WMICategoryString, @WMIEventCode, @WMIUser, @WMIComputerName, @WMIMessage, GETDATE() )"
            ' The parameters are added in a different order from the columns in Query. SqlClient
            ' matches parameters by name, so the order makes no difference.
            SQLCmd.Parameters.AddWithValue("@WMILogFile", WMILogFile)
            ' The record number and event code are Integers and go in without any check.
            SQLCmd.Parameters.AddWithValue("@WMIRecordNumber", WMIRecordNumber)
            SQLCmd.Parameters.AddWithValue("@WMIType", WMIType)
            SQLCmd.Parameters.AddWithValue("@WMITimeGenerated", WMITimeGenerated)
            SQLCmd.Parameters.AddWithValue("@WMISourceName", WMISourceName)
            SQLCmd.Parameters.AddWithValue("@WMICategoryString", WMICategoryString)
            SQLCmd.Parameters.AddWithValue("@WMIEventCode", WMIEventCode)
            SQLCmd.Parameters.AddWithValue("@WMIUser", WMIUser)
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            ' If(WMIMessage, "") sends an empty string instead of Nothing. AddWithValue with
            ' Nothing would leave the parameter without a value.
            SQLCmd.Parameters.AddWithValue("@WMIMessage", If(WMIMessage, ""))

            'Open the SQL Connection
            If SQLConnEvent.State <> ConnectionState.Open Then SQLConnEvent.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnEvent
            SQLCmd.CommandText = Query
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Unlike the other Log_ methods, this catch writes the query text instead of
            ' ex.Message. The query has no parameter values, so they do not appear in the log.
            Call TextFileLogging(Now & vbCrLf & Query & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

    Public Sub Log_CheckMemory(ByVal WMIComputerName As String, ByVal WMIFreePhisicalMemory As String, ByVal WMIPercentage As Integer, ByVal CheckResult As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIComputerName = Replace(WMIComputerName, "'", "")

            ' The limit of 15 matches the nvarchar(15) column. The value is stored as text, so any
            ' string of up to 15 characters is accepted.
            If WMIFreePhisicalMemory = "" Or Len(WMIFreePhisicalMemory) > 15 Then TextFileLogging(Now & vbCrLf & "WMIFreePhisicalMemory parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIFreePhisicalMemory = Replace(WMIFreePhisicalMemory, "'", "")

            If CheckResult = "" Or Len(CheckResult) > 10 Then TextFileLogging(Now & vbCrLf & "CheckResult parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckResult = Replace(CheckResult, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckMemory]([WMIComputerName], [WMIFreePhisicalMemory], [WMIPercentage], [CheckResult], [CheckDate]) VALUES(@WMIComputerName, @WMIFreePhisicalMemory, @WMIPercentage, @CheckResult, GETDATE() )"
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            SQLCmd.Parameters.AddWithValue("@WMIFreePhisicalMemory", WMIFreePhisicalMemory)
            ' WMIPercentage goes into an int column without a range check.
            SQLCmd.Parameters.AddWithValue("@WMIPercentage", WMIPercentage)
            SQLCmd.Parameters.AddWithValue("@CheckResult", CheckResult)

            'Open the SQL Connection
            If SQLConnMemory.State <> ConnectionState.Open Then SQLConnMemory.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnMemory
            SQLCmd.CommandText = Query
            ' The insert uses SQLConnMemory, and the method reopens it here if StartConn or
            ' StopConn left it closed.
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

    Public Sub Log_CheckService(ByVal WMIComputerName As String, ByVal ServiceName As String, ByVal ServiceStatus As String, ByVal CheckResult As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIComputerName = Replace(WMIComputerName, "'", "")

            ' The limit of 100 matches the nvarchar(100) ServiceName column.
            If ServiceName = "" Or Len(ServiceName) > 100 Then TextFileLogging(Now & vbCrLf & "ServiceName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            ServiceName = Replace(ServiceName, "'", "")

            ' ServiceStatus and CheckResult both have a limit of 10, matching their nvarchar(10)
            ' columns.
            If ServiceStatus = "" Or Len(ServiceStatus) > 10 Then TextFileLogging(Now & vbCrLf & "ServiceStatus parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            ServiceStatus = Replace(ServiceStatus, "'", "")

            If CheckResult = "" Or Len(CheckResult) > 10 Then TextFileLogging(Now & vbCrLf & "CheckResult parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckResult = Replace(CheckResult, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckService]([WMIComputerName], [ServiceName],[ServiceStatus], [CheckResult], [CheckDate]) VALUES(@WMIComputerName, @ServiceName, @ServiceStatus, @CheckResult, GETDATE() )"
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            SQLCmd.Parameters.AddWithValue("@ServiceName", ServiceName)
            SQLCmd.Parameters.AddWithValue("@ServiceStatus", ServiceStatus)
            SQLCmd.Parameters.AddWithValue("@CheckResult", CheckResult)

            'Open the SQL Connection
            If SQLConnService.State <> ConnectionState.Open Then SQLConnService.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnService
            SQLCmd.CommandText = Query
            ' A failed insert is only logged, so the caller cannot tell whether this row was
            ' written.
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

    Public Sub Log_CheckFileSystem(ByVal WMIComputerName As String, ByVal ChangeType As String, ByVal FilePath As String, ByVal CheckResult As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIComputerName = Replace(WMIComputerName, "'", "")

            If ChangeType = "" Or Len(ChangeType) > 25 Then TextFileLogging(Now & vbCrLf & "ChangeType parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            ChangeType = Replace(ChangeType, "'", "")

            ' The limit of 255 matches the nvarchar(255) FilePath column. Removing quotes changes
            ' the stored path, for example C:\a'b becomes C:\ab.
            If FilePath = "" Or Len(FilePath) > 255 Then TextFileLogging(Now & vbCrLf & "FilePath parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            FilePath = Replace(FilePath, "'", "")

            If CheckResult = "" Or Len(CheckResult) > 10 Then TextFileLogging(Now & vbCrLf & "CheckResult parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckResult = Replace(CheckResult, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckFileSystem]([WMIComputerName], [ChangeType],[FilePath], [CheckResult], [CheckDate]) VALUES(@WMIComputerName, @ChangeType, @FilePath, @CheckResult, GETDATE() )"
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            SQLCmd.Parameters.AddWithValue("@ChangeType", ChangeType)
            SQLCmd.Parameters.AddWithValue("@FilePath", FilePath)
            SQLCmd.Parameters.AddWithValue("@CheckResult", CheckResult)

            'Open the SQL Connection
            If SQLConnFileSystem.State <> ConnectionState.Open Then SQLConnFileSystem.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnFileSystem
            SQLCmd.CommandText = Query
            ' The insert uses SQLConnFileSystem, which is opened here if needed.
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

    Public Sub Log_CheckCustom(ByVal WMIComputerName As String, ByVal CheckAlias As String, ByVal CheckValue As String, ByVal CheckResult As String)

        Dim SQLCmd As New SqlCommand
        Dim Query As String

        Try

            'Parameter Validation
            If WMIComputerName = "" Or Len(WMIComputerName) > 64 Then TextFileLogging(Now & vbCrLf & "WMIComputerName parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            WMIComputerName = Replace(WMIComputerName, "'", "")

            If CheckAlias = "" Or Len(CheckAlias) > 25 Then TextFileLogging(Now & vbCrLf & "CheckAlias parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckAlias = Replace(CheckAlias, "'", "")

            ' CheckValue is stored as nvarchar(255) text whatever it contains, so numeric results
            ' are kept as strings.
            If CheckValue = "" Or Len(CheckValue) > 255 Then TextFileLogging(Now & vbCrLf & "CheckValue parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckValue = Replace(CheckValue, "'", "")

            If CheckResult = "" Or Len(CheckResult) > 10 Then TextFileLogging(Now & vbCrLf & "CheckResult parameter is invalid" & vbCrLf & "-----------------") : Exit Sub
            CheckResult = Replace(CheckResult, "'", "")

            'Build DB query
            Query = "INSERT INTO " & QuoteDBName(Priv_Database) & ".[dbo].[CheckCustom]([WMIComputerName], [CheckAlias],[CheckValue], [CheckResult], [CheckDate]) VALUES(@WMIComputerName, @CheckAlias, @CheckValue, @CheckResult, GETDATE() )"
            SQLCmd.Parameters.AddWithValue("@WMIComputerName", WMIComputerName)
            SQLCmd.Parameters.AddWithValue("@CheckAlias", CheckAlias)
            SQLCmd.Parameters.AddWithValue("@CheckValue", CheckValue)
            SQLCmd.Parameters.AddWithValue("@CheckResult", CheckResult)

            'Open the SQL Connection
            If SQLConnCustom.State <> ConnectionState.Open Then SQLConnCustom.Open()

            'Exec SQL Query
            SQLCmd.Connection = SQLConnCustom
            SQLCmd.CommandText = Query
            ' The insert uses SQLConnCustom, the last connection StartConn opens. If an earlier
            ' Open in StartConn failed, this connection still has no connection string, and the
            ' Open above throws into the catch.
            SQLCmd.ExecuteNonQuery()

        Catch ex As Exception
            Call TextFileLogging(Now & vbCrLf & ex.Message & vbCrLf & ex.ToString & vbCrLf & "-----------------")
            LastLog = ex.ToString
        End Try

    End Sub

#End Region

End Class
