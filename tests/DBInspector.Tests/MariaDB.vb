''' <summary>
''' The MariaDB server the tests use, on this machine unless DBINSPECTOR_MYSQL_SERVER says otherwise.
''' .ci/run creates the user and the databases.
''' </summary>
Public Module MariaDB
    Public ReadOnly Server As String = If(Environment.GetEnvironmentVariable("DBINSPECTOR_MYSQL_SERVER"), "localhost")
    Public Const User As String = "dbinspector"
    Public Const Password As String = "dbinspector"
    Public Const SourceDatabase As String = "dbinspector_source"
    Public Const DestinationDatabase As String = "dbinspector_destination"

    Public Function Open(ByVal Database As String) As MySql
        Return New MySql(Server, Database, "", User, Password)
    End Function

    ''' <summary>Drops every table of the database, then runs the statements.</summary>
    Public Sub Reset(ByVal Database As String, ByVal ParamArray Statements() As String)
        Using DB As MySql = Open(Database)
            DB.OpenConnection()
            For Each Row As DataRow In DB.db_GetTables().Rows
                DB.RunSQL("drop table " & Row("tablename").ToString())
            Next
            For Each Statement As String In Statements
                DB.RunSQL(Statement)
            Next
        End Using
    End Sub

    Public Sub Fill(ByVal Settings As ConnectionSettings, ByVal Database As String)
        Settings.Type = ConnectionSettings.ProfileTypes.MySql
        Settings.MySqlServer = Server
        Settings.MySqlDatabase = Database
        Settings.MySqlUsername = User
        Settings.MySqlPassword = Password
    End Sub
End Module
