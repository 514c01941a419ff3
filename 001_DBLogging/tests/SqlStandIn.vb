Imports System.Data.SqlClient

''' <summary>
''' Test helper: the SQL Server stand-in named by HM_SQL_SERVER, HM_SQL_LOGIN and HM_SQL_PASSWORD
''' (README), loggers pointed at it, and queries run on it.
''' </summary>
Friend Module SqlStandIn

    Public Function Setting(Name As String) As String
        Dim Value = Environment.GetEnvironmentVariable(Name)
        If String.IsNullOrEmpty(Value) Then Throw New InvalidOperationException(Name & " is not set: start the SQL Server stand-in as the README says.")
        Return Value
    End Function

    Public Function Logger(Database As String) As DBLogging.MSSQLLogging
        Return New DBLogging.MSSQLLogging With {.SQLServerName = Setting("HM_SQL_SERVER"), .Login = Setting("HM_SQL_LOGIN"), .Password = Setting("HM_SQL_PASSWORD"), .Database = Database}
    End Function

    ' A new database with its tables, made by TestConnection with its prompts answered Yes and OK.
    Public Function NewDatabase() As String
        Dim Database = "HM" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Using Answers As New Dialogs({"Yes"}, {"OK"}, {"OK"})
            Assert.Equal("OK", Logger(Database).TestConnection())
        End Using
        Return Database
    End Function

    Public Function Query(Sql As String) As List(Of Object())
        Dim Rows As New List(Of Object())
        Dim Builder As New SqlConnectionStringBuilder With {.DataSource = Setting("HM_SQL_SERVER"), .UserID = Setting("HM_SQL_LOGIN"), .Password = Setting("HM_SQL_PASSWORD")}
        Using Connection As New SqlConnection(Builder.ConnectionString)
            Connection.Open()
            Using Reader = New SqlCommand(Sql, Connection).ExecuteReader()
                While Reader.Read()
                    Dim Row(Reader.FieldCount - 1) As Object
                    Reader.GetValues(Row)
                    Rows.Add(Row)
                End While
            End Using
        End Using
        Return Rows
    End Function

End Module
