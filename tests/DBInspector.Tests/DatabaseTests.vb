''' <summary>
''' The database helpers build SQL, run it and read tables. MySql and ODBCDatabase run on
''' MariaDB (dbinspector_source only); the quoting helpers of every class run without a server.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Reaches the source database through the MySQL ODBC driver, using the shared MariaDB server,
    ''' user and password. The connection is opened before it is returned, so callers can run SQL at
    ''' once.
    ''' </summary>
    Private Shared Function OpenOdbc() As ODBCDatabase
        Dim DB As New ODBCDatabase("DRIVER={MySQL ODBC 3.51 Driver};SERVER=" & MariaDB.Server & ";DATABASE=" & SourceDatabase & ";USER=" & User & ";PASSWORD=" & Password & ";")
        DB.OpenConnection()
        Return DB
    End Function

    <Fact>
    Public Sub DBUpdaterBuildsInsertAndUpdateSql()
        ' One field, given a value of each kind in turn: AddField replaces the earlier value.
        Dim U As New DBUpdater("people", "id", "'", True)
        ' The single quote is doubled and the trailing Chr(0) is dropped from the value. Because
        ' the field name is the same each time, every AddField below replaces the earlier value,
        ' and the INSERT keeps exactly one column.
        U.AddField("name", "O'Brien" & Chr(0))
        Assert.Equal("INSERT INTO people(name) VALUES ('O''Brien')", U.InsertSQL())
        ' A Nothing string is written as an empty quoted string, not as NULL.
        U.AddField("name", CType(Nothing, String))
        Assert.Equal("INSERT INTO people(name) VALUES ('')", U.InsertSQL())
        ' While booleans are written as bit values, True becomes 1 and False becomes 0.
        U.AddField("name", True)
        Assert.Equal("INSERT INTO people(name) VALUES (1)", U.InsertSQL())
        U.AddField("name", False)
        Assert.Equal("INSERT INTO people(name) VALUES (0)", U.InsertSQL())
        ' Once bit values are turned off, True is written as the bare word True.
        U.ShowBooleanValuesAsBitValues = False
        U.AddField("name", True)
        Assert.Equal("INSERT INTO people(name) VALUES (True)", U.InsertSQL())
        ' A zero Double is written as NULL, not as 0.
        U.AddField("name", 0.0)
        Assert.Equal("INSERT INTO people(name) VALUES (NULL)", U.InsertSQL())
        ' The culture is switched to de-DE, which writes 2.5 as 2,5 and orders dates differently.
        ' The assertions check that numbers and dates are still formatted the same way, and
        ' Finally restores the culture so later tests on this thread are not affected.
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            U.AddField("name", 2.5)
            Assert.Equal("INSERT INTO people(name) VALUES (2.5)", U.InsertSQL())
            U.AddField("name", New Date(2024, 3, 5, 14, 5, 0))
            Assert.Equal("INSERT INTO people(name) VALUES ('2024-03-05 14:05:00')", U.InsertSQL())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
        ' Date.MinValue is written as NULL, just as 0.0 was.
        U.AddField("name", Date.MinValue)
        Assert.Equal("INSERT INTO people(name) VALUES (NULL)", U.InsertSQL())

        ' UpdateSQL puts WhereClause after WHERE unchanged and lists each field as name=value.
        U.AddField("name", "x")
        U.WhereClause = "id=3"
        Assert.Equal("UPDATE people SET name='x' WHERE id=3", U.UpdateSQL())
        ' With WrapFieldsInBrackets on, each field name gets square brackets.
        U.WrapFieldsInBrackets = True
        Assert.Equal("UPDATE people SET [name]='x' WHERE id=3", U.UpdateSQL())
        ' A name that already has brackets is not wrapped a second time.
        Dim Bracketed As New DBUpdater("people")
        Bracketed.WrapFieldsInBrackets = True
        Bracketed.AddField("[Full Name]", "y")
        Assert.Equal("INSERT INTO people([Full Name]) VALUES ('y')", Bracketed.InsertSQL())

        ' Sql Server isn't here, so the insert fails on its closed connection, after the SQL is built.
        Dim Failure As Exception = Assert.Throws(Of Exception)(Sub() UpdatePeople(New SqlClient.SqlConnection(), 0, Nothing))
        ' The message begins with the SQL that was built. Its table People and field Name match
        ' this file's UpdatePeople method name and its Name parameter. The PeopleID value of 0
        ' leaves out the key, so an INSERT is built, and the Nothing name becomes ''.
        Assert.StartsWith("SQL failed (INSERT INTO People(Name) VALUES (''))", Failure.Message)
    End Sub

    ''' <summary>
    ''' The expected SQL takes its table and field from this method, so the method is kept out of
    ''' inlining and stays its own frame on the call stack.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function UpdatePeople(ByVal Conn As SqlClient.SqlConnection, ByVal PeopleID As Integer, ByVal Name As String) As Integer
        ' The argument values are passed in the same order as this method's parameters:
        ' connection, key, then name.
        Return DBUpdater.ReflectSQLClient(New Object() {Conn, PeopleID, Name})
    End Function

    <Fact>
    Public Sub MySqlRunsDBUpdaterAndReturnsTheKey()
        ' The table is created fresh, so its auto-increment keys start at 1, and the keys asserted
        ' below depend on that.
        MariaDB.Reset(SourceDatabase, "create table people (id int auto_increment primary key, name varchar(50), active bit, score double, seen datetime)")
        Using DB As MySql = MariaDB.Open(SourceDatabase)
            DB.OpenConnection()
            Dim Ann As New DBUpdater("people", "id", "'", True)
            Ann.AddField("name", "Ann O'Neil")
            Ann.AddField("active", True)
            Ann.AddField("score", 0.0)
            Ann.AddField("seen", New Date(2024, 3, 5, 14, 5, 0))
            ' When a key field is named, RunSQL on an insert returns the new row's key: 1 for Ann,
            ' then 2 for Bob.
            Assert.Equal(1, DB.RunSQL(Ann))
            Dim Bob As New DBUpdater("people", "id", "'", True)
            Bob.AddField("name", "Bob")
            Assert.Equal(2, DB.RunSQL(Bob))
            ' With no key field named, RunSQL returns 0 even though the row is inserted.
            Dim NoKey As New DBUpdater("people")
            NoKey.AddField("name", "Cy")
            Assert.Equal(0, DB.RunSQL(NoKey))

            ' When WhereClause is set, RunSQL updates instead of inserting and returns the key of
            ' the updated row (1), not the highest key so far (3).
            Dim Fix As New DBUpdater("people", "id", "'", True)
            Fix.AddField("score", 4.5)
            Fix.WhereClause = "id=1"
            Assert.Equal(1, DB.RunSQL(Fix)) ' the updated row's key, not the highest
            ' Reading the row back shows the quote kept, the bit read as True, the score replaced
            ' by 4.5 and the date stored to the second.
            Dim Ann1 As DataRow = DB.GetDT("select name, active, score, seen from people where id=1").Rows(0)
            Assert.Equal(New Object() {"Ann O'Neil", True, 4.5, New Date(2024, 3, 5, 14, 5, 0)}, Ann1.ItemArray)
            ' Bob never set a score, so the column reads back as DBNull.
            Assert.Equal(DBNull.Value, DB.GetScalar("select score from people where id=2"))
        End Using
    End Sub

    <Fact>
    Public Sub MySqlRunsSqlAndReadsTables()
        ' Two tables are created so the listing order can be checked: areas comes before towns.
        MariaDB.Reset(SourceDatabase, "create table towns (id int auto_increment primary key, name varchar(20))", "create table areas (id int)")
        Using DB As MySql = MariaDB.Open(SourceDatabase)
            DB.OpenConnection()
            DB.RunSQL("insert into towns (name) values ('Napier'), ('Hastings')")

            ' db_GetTables returns columns named ownername and tablename, with an empty owner for
            ' every MySql table.
            Dim Tables As DataTable = DB.db_GetTables()
            Assert.Equal(New String() {"ownername", "tablename"}, {Tables.Columns(0).ColumnName, Tables.Columns(1).ColumnName})
            Assert.Equal(New Object() {"", "areas"}, Tables.Rows(0).ItemArray)
            Assert.Equal(New Object() {"", "towns"}, Tables.Rows(1).ItemArray)
            Assert.Equal(2, Tables.Rows.Count)

            ' The server returns count(*) as a Long, so the expected value is 2L, not 2.
            Assert.Equal(2L, DB.GetScalar("select count(*) from " & DB.FormatTableName("towns")))
            ' With FillSchema set to True, the table's primary key comes back as the id column.
            Dim Towns As DataTable = DB.GetDT("select id, name from towns order by id", True)
            Assert.Equal("Hastings", Towns.Rows(1)("name"))
            Assert.Equal(New DataColumn() {Towns.Columns("id")}, Towns.PrimaryKey)
            ' GetDR hands back a reader that is already open, and the caller has to dispose it.
            Using R As IDataReader = DB.GetDR("select name from towns where id = 1")
                Assert.True(R.Read())
                Assert.Equal("Napier", R.GetString(0))
                Assert.False(R.Read())
            End Using

            ' MySql wraps the driver error in a plain Exception. Its message starts with "Could
            ' not query database:", then the driver text with its SQLSTATE 42S02.
            Dim Failure As Exception = Assert.Throws(Of Exception)(Sub() DB.RunSQL("insert into nowhere values (1)"))
            Assert.StartsWith("Could not query database: ERROR [42S02] ", Failure.Message)
            Assert.EndsWith("Table 'dbinspector_source.nowhere' doesn't exist", Failure.Message)
        End Using
    End Sub

    <Fact>
    Public Sub OdbcDatabaseRunsSqlAndListsColumns()
        ' The columns are declared in an order that is not alphabetical, so the sorted listing
        ' asserted at 336 can be told apart from the declared order.
        MariaDB.Reset(SourceDatabase, "create table towns (name varchar(20), id int auto_increment primary key, founded datetime)")
        Using DB As ODBCDatabase = OpenOdbc()
            DB.RunSQL("insert into towns (name) values ('Napier')")
            Assert.Equal(1L, DB.GetScalar("select count(*) from towns"))
            Dim Towns As DataTable = DB.GetDT("select * from towns")
            ' The founded column was never given a value, so it reads as DBNull.
            Assert.Equal(New Object() {"Napier", 1, DBNull.Value}, Towns.Rows(0).ItemArray)
            Using R As IDataReader = DB.GetDR("select name from towns")
                Assert.True(R.Read())
                Assert.Equal("Napier", R.GetString(0))
            End Using

            ' The driver names the types integer, varchar and datetime, none of which is an
            ' ODBCColumnTypes member: each is traced and taken as M, which is ColumnTypes.ntext.
            Dim Log As New StringWriter
            ' The listener is added only around db_GetColumns, and Finally removes it so later
            ' traces don't go into this StringWriter.
            Dim Listener As New TextWriterTraceListener(Log)
            Trace.Listeners.Add(Listener)
            Dim Columns As ArrayList
            Try
                Columns = DB.db_GetColumns("towns")
            Finally
                Trace.Listeners.Remove(Listener)
            End Try
            Dim Names As New ArrayList
            ' Every column comes back as ntext with MaxLength -1 and the MSAccess provider. None
            ' is marked as a primary key, not even id.
            For Each C As Column In Columns
                Names.Add(C.Name)
                Assert.Equal(ColumnTypes.ntext, C.SQLColumnType)
                Assert.Equal(-1L, C.MaxLength)
                Assert.False(C.PrimaryKey)
                Assert.Equal(DBProviders.MSAccess, C.DBProvider)
            Next
            Assert.Equal(New Object() {"founded", "id", "name"}, Names.ToArray())
            ' The trace names the unmapped type, the assumed type and the column.
            Assert.Contains("error: ODBC column type 'integer' has not been mapped to the ODBCColumnTypes enumeration. Type 'string' will be assumed for column id", Log.ToString())

            ' Unlike MySql, the ODBC error is not wrapped.
            Assert.Throws(Of Odbc.OdbcException)(Sub() DB.RunSQL("insert into nowhere values (1)"))
        End Using
    End Sub

    <Fact>
    Public Sub MySqlFormatsNamesAndValues()
        ' Name and value formatting need no connection, so a new, unconnected instance is enough.
        Dim DB As New MySql()
        ' MySql replaces square brackets with backticks and puts the owner in front of the table
        ' name.
        Assert.Equal("`towns`", DB.FormatTableName("[towns]"))
        Assert.Equal("`geo`.`towns`", DB.FormatTableName("towns", "[geo]"))
        Assert.Equal("`name`", DB.FormatColumnName("[name]"))
        ' MySql doubles both single quotes and backslashes. The ODBC class at 363 doubles only the
        ' quotes.
        Assert.Equal("'O''Brien \\ Co'", DB.FormatFieldValue("O'Brien \ Co", ColumnTypes.varchar))
        Assert.Equal("'2024-03-05 14:05'", DB.FormatFieldValue("2024-03-05 14:05", ColumnTypes.datetime))
        ' A numeric value for a numeric type is written bare, and a value that isn't numeric, such
        ' as n/a, is quoted.
        Assert.Equal("12", DB.FormatFieldValue("12", ColumnTypes.int))
        Assert.Equal("'n/a'", DB.FormatFieldValue("n/a", ColumnTypes.int))
    End Sub

    <Fact>
    Public Sub OdbcDatabaseFormatsNamesAndValues()
        ' The DSN is never opened, since only the formatting is used.
        Dim DB As New ODBCDatabase("DSN=none")
        ' The ODBC class drops the owner and adds brackets only when the name contains a space, as
        ' at 362. A name that already has brackets is kept as it is.
        Assert.Equal("towns", DB.FormatTableName("towns", "dbo"))
        Assert.Equal("[old towns]", DB.FormatTableName("[old towns]"))
        Assert.Equal("name", DB.FormatColumnName("name"))
        Assert.Equal("[full name]", DB.FormatColumnName("full name"))
        Assert.Equal("'O''Brien \ Co'", DB.FormatFieldValue("O'Brien \ Co", ColumnTypes.nchar))
        ' Date values are quoted as given and not reformatted, so 5/3/2024 stays ambiguous.
        Assert.Equal("'5/3/2024'", DB.FormatFieldValue("5/3/2024", ColumnTypes.smalldatetime))
        Assert.Equal("1.5", DB.FormatFieldValue("1.5", ColumnTypes.decimal))
        Assert.Equal("'n/a'", DB.FormatFieldValue("n/a", ColumnTypes.decimal))
    End Sub

    <Fact>
    Public Sub SqlServerFormatsNamesAndValues()
        ' Sql Server brackets the owner and the name. Doubled brackets such as [[Name]] collapse
        ' to a single pair.
        Dim DB As New MSSqlServer()
        Assert.Equal("[Orders]", DB.FormatTableName("[Orders]"))
        Assert.Equal("[dbo].[Orders]", DB.FormatTableName("Orders", "[dbo]"))
        Assert.Equal("[Name]", DB.FormatColumnName("[[Name]]"))
        Assert.Equal("'O''Brien'", DB.FormatFieldValue("O'Brien", ColumnTypes.ntext))
        Assert.Equal("'2024-03-05 14:05:00'", DB.FormatFieldValue("2024-03-05 14:05:00", ColumnTypes.datetime))
        ' The date 0001-01-01, which is the date part of Date.MinValue, becomes NULL.
        Assert.Equal("NULL", DB.FormatFieldValue("0001-01-01", ColumnTypes.smalldatetime))
        ' For bit columns, True and False in any case become 1 and 0, and 1 is kept. Any other
        ' text, such as yes, is quoted.
        Assert.Equal("1", DB.FormatFieldValue("True", ColumnTypes.bit))
        Assert.Equal("0", DB.FormatFieldValue("FALSE", ColumnTypes.bit))
        Assert.Equal("1", DB.FormatFieldValue("1", ColumnTypes.bit))
        Assert.Equal("7", DB.FormatFieldValue("7", ColumnTypes.int))
        Assert.Equal("'n/a'", DB.FormatFieldValue("n/a", ColumnTypes.int))
        Assert.Equal("'yes'", DB.FormatFieldValue("yes", ColumnTypes.bit))
    End Sub

    <Fact>
    Public Sub AccessFormatsNamesAndValues()
        ' Access drops the owner and wraps dates in # signs instead of quotes.
        Dim DB As New MSAccess()
        Assert.Equal("[Orders]", DB.FormatTableName("Orders", "dbo"))
        Assert.Equal("[Name]", DB.FormatColumnName("[Name]"))
        Assert.Equal("'O''Brien'", DB.FormatFieldValue("O'Brien", ColumnTypes.text))
        Assert.Equal("#2024-03-05 14:05:00#", DB.FormatFieldValue("2024-03-05 14:05:00", ColumnTypes.datetime))
        Assert.Equal("-3", DB.FormatFieldValue("-3", ColumnTypes.smallint))
        Assert.Equal("'n/a'", DB.FormatFieldValue("n/a", ColumnTypes.smallint))
    End Sub

    <Fact>
    Public Sub AccessDatabaseQueryFailureIsThrown()
#Disable Warning BC40000
        Assert.Throws(Of Exception)(Function() Database.GetDT(Nothing, "select 1"))
#Enable Warning BC40000
    End Sub

End Class
