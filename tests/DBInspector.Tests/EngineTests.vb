Imports SydaRa.DB.DBInspector.Rules

''' <summary>
''' The engine compares two inspectors, applies the profile's rules and scripts the difference.
''' Sql Server can't run here, so its inspectors are filled in memory; MySql runs on MariaDB.
''' </summary>
Public Class EngineTests

    ''' <summary>
    ''' Key is passed as both the fourth and the sixth argument and its negation as the seventh. A
    ''' key column therefore scripts as INT IDENTITY NOT NULL, as asserted at 470, and every other
    ''' column as NULL, as asserted at 473.
    ''' </summary>
    Private Shared Function Col(ByVal Name As String, ByVal Type As ColumnTypes, ByVal Size As Long, Optional ByVal Key As Boolean = False) As Column
        Return New Column(DBProviders.MSSQLServer, Name, Type, Key, Size, Key, Not Key, False, "", "")
    End Function

    ''' <summary>
    ''' The owner dbo is what makes generated SQL name tables as [dbo].[Name].
    ''' </summary>
    Friend Shared Function Tbl(ByVal Name As String, ByVal ParamArray Columns() As Column) As Table
        Dim T As New Table(Name)
        T.Owner = "dbo"
        T.Columns.AddRange(Columns)
        Return T
    End Function

    ''' <summary>
    ''' Both inspectors wrap connections that are never opened, so tests fill the inspectors'
    ''' collections directly before calling Compare.
    ''' </summary>
    Friend Shared Function SqlServerEngine(ByVal Source As MSSqlServer, ByVal Destination As MSSqlServer) As Engine
        Dim E As New Engine
        E.CurrentProfile = New Profile("Nightly", Date.Now)
        E.CurrentProfile.Type = ConnectionSettings.ProfileTypes.SqlServer
        E.Inspector1 = New MSSqlInspector(Source)
        E.Inspector2 = New MSSqlInspector(Destination)
        Return E
    End Function

    ''' <summary>
    ''' Returns the first pending command whose description matches exactly, or Nothing, which tests
    ''' use to show a command was not generated.
    ''' </summary>
    Friend Shared Function Find(ByVal Inspector As BaseInspector, ByVal Description As String) As SqlCommand
        For Each Cmd As SqlCommand In Inspector.PendingSql
            If Cmd.Description = Description Then Return Cmd
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub SqlServerCompareScriptsTheDifference()
        Dim E As Engine = SqlServerEngine(New MSSqlServer(), New MSSqlServer())
        With E.Inspector1
            .Tables.Add(Tbl("Orders", Col("Id", ColumnTypes.int, 4, True), Col("Note", ColumnTypes.nvarchar, 50)))
            .Tables.Add(Tbl("Customers", Col("Email", ColumnTypes.varchar, 100)))
            .Indexes.Add(New Index("Customers", "IX_Email", False, True, False, False, New ArrayList({"Email"})))
            .Views.Add(New View("vTotals", "create view vTotals as select 1 as a", 36))
            .StoredProcedures.Add(New StoredProcedure("pClean", "create procedure pClean as delete from Orders", 45))
        End With
        With E.Inspector2
            .Tables.Add(Tbl("Customers", Col("Email", ColumnTypes.varchar, 50)))
            .Views.Add(New View("vTotals", "create view vTotals as select 2 as a", 36))
            .StoredProcedures.Add(New StoredProcedure("pClean", "CREATE PROCEDURE pClean as select 1", 34))
        End With
        ' The rule covers CreateTable commands whose name starts with "ord". It matches Orders
        ' despite the different case, and Ignored comes back as 1.
        Dim Rule As New Ignore
        Rule.Name = "Skip orders"
        Rule.ObjectTypes = New SqlCommand.SqlCommandTypes() {SqlCommand.SqlCommandTypes.CreateTable}
        Rule.NameMatchType = NameMatchTypes.startswith
        Rule.ObjectName = "ord"
        E.CurrentProfile.Rules.Add(Rule)

        E.Compare(True)
        Dim Counts As New Hashtable
        Dim Applied, Ignored As Integer
        ' The counts of applied and ignored rules come back through the two ByRef arguments.
        E.ApplyRulesToDifference(5, Counts, Applied, Ignored)

        ' An ignored command is still built with its full SQL. It is only flagged with Ignore.
        Dim Create As SqlCommand = Find(E.Inspector2, "Create table Orders")
        Assert.StartsWith("CREATE TABLE [dbo].[Orders](", Create.SQL(0).ToString())
        Assert.Contains("[Id] INT IDENTITY NOT NULL", Create.SQL(0).ToString())
        Assert.True(Create.Ignore)
        Assert.Equal(1, Ignored)
        ' A wider column in the source gives an ALTER COLUMN to the source size, 100.
        Assert.Equal("ALTER TABLE [dbo].[Customers] ALTER COLUMN [Email] VARCHAR(100) NULL ;", Find(E.Inspector2, "Update column Customers.Email").SQL(0))
        ' The source's CREATE VIEW is rewritten as ALTER VIEW, because the view already exists in
        ' the destination.
        Assert.Equal("ALTER VIEW vTotals as select 1 as a", Find(E.Inspector2, "Update view vTotals").SQL(0))
        Assert.Equal(SqlCommand.SqlCommandTypes.CreateIndex, Find(E.Inspector2, "Create index Customers.IX_Email").Type)
        Dim Proc As SqlCommand = Find(E.Inspector2, "Update stored procedure pClean")
        Assert.Equal("ALTER PROCEDURE pClean as delete from Orders", Proc.SQL(0))
        ' DescriptionOfCurrentObject holds the destination's existing text, as it was written
        ' there.
        Assert.Equal("CREATE PROCEDURE pClean as select 1", Proc.DescriptionOfCurrentObject.ToString())
        Assert.Equal(SqlCommand.SqlCommandTypes.UpdateStoredProcedure, Proc.Type)

        ' Only commands that are not ignored are selected. The script below holds no CREATE TABLE,
        ' so unselected commands are left out of it.
        For Each Cmd As SqlCommand In E.Inspector2.PendingSql
            Cmd.IsSelected = Not Cmd.Ignore
        Next
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "dbinspector-test", "difference.sql")
        E.ScriptDifference(FileName)
        Dim Script As String = File.ReadAllText(FileName)
        ' The script starts with a comment block that holds the profile name.
        Assert.StartsWith("/*" & Environment.NewLine & "Nightly" & vbCrLf, Script)
        Assert.Contains("ALTER VIEW vTotals as select 1 as a", Script)
        Assert.Contains("GO", Script)
        Assert.DoesNotContain("CREATE TABLE", Script)

        ' A bare file name is written to the current folder.
        Dim Current As String = Environment.CurrentDirectory
        ' The current folder is changed only for this call, and Finally puts it back so other
        ' tests aren't affected.
        Environment.CurrentDirectory = Path.GetDirectoryName(FileName)
        Try
            E.ScriptDifference("bare.sql")
        Finally
            Environment.CurrentDirectory = Current
        End Try
        ' The script written from a bare file name lands in the current folder and has the same
        ' length as the one written from the full path.
        Assert.Equal(Script.Length, File.ReadAllText(Path.Combine(Path.GetDirectoryName(FileName), "bare.sql")).Length)
    End Sub

    <Fact>
    Public Sub AccessCompareNotesViewsTheViewUses()
        Dim E As New Engine
        E.CurrentProfile = New Profile("Access", Date.Now)
        E.CurrentProfile.Type = ConnectionSettings.ProfileTypes.MSAccess
        E.Inspector1 = New MSAccessInspector(New MSAccess())
        E.Inspector2 = New MSAccessInspector(New MSAccess())
        ' The view name has a space and parentheses, and Report refers to it in brackets.
        E.Inspector1.Views.Add(New View("Orders (2024)", "create view [Orders (2024)] as select 1 as a", 44))
        E.Inspector1.Views.Add(New View("Report", "create view Report as select * from [Orders (2024)]", 51))

        E.Compare(True)

        ' Report's user comment lists the view it uses. The used view itself, which uses no other
        ' view, has an empty comment.
        Assert.Contains(" - Orders (2024)", Find(E.Inspector2, "Create view Report").UserComment.ToString())
        Assert.Equal("", Find(E.Inspector2, "Create view Orders (2024)").UserComment.ToString())
    End Sub

    <Fact>
    Public Sub MySqlCompareReportsTheMissingTable()
        ' The source has one table, invoices, that the destination lacks.
        MariaDB.Reset(SourceDatabase, "create table customers (id int)", "create table invoices (id int)")
        MariaDB.Reset(DestinationDatabase, "create table customers (id int)")
        Dim E As New Engine
        E.CurrentProfile = New Profile("MariaDB", Date.Now)
        E.CurrentProfile.Type = ConnectionSettings.ProfileTypes.MySql
        MariaDB.Fill(E.CurrentProfile.Source, SourceDatabase)
        MariaDB.Fill(E.CurrentProfile.Destination, DestinationDatabase)

        ' A refused login is traced without its password.
        E.CurrentProfile.Source.MySqlPassword = "not-the-password"
        E.Connect(True, True)
        Dim Log As New StringWriter
        Dim Listener As New TextWriterTraceListener(Log)
        Trace.Listeners.Add(Listener)
        Try
            E.LoadSource()
        Finally
            Trace.Listeners.Remove(Listener)
        End Try
        Assert.Contains("PASSWORD=*****;", Log.ToString())
        Assert.DoesNotContain("not-the-password", Log.ToString())

        ' The right password is set and Connect is called again before loading.
        E.CurrentProfile.Source.MySqlPassword = Password
        E.Connect(True, True)
        Assert.True(E.LoadSource())
        Assert.True(E.LoadDestination())
        E.Compare(True)

        ' Inspector1 holds every source table.
        Assert.Equal(2, E.Inspector1.Tables.Count)
        Assert.NotNull(Find(E.Inspector2, "Create table invoices"))
        ' Both sides have customers, so no create command for it is in the difference.
        ' Inspector1Structure still holds one, because both sides having the table does not remove
        ' it from that inspector.
        Assert.Null(Find(E.Inspector2, "Create table customers"))
        Assert.NotNull(Find(E.Inspector1Structure, "Create table customers"))
        E.Dispose()
    End Sub

End Class
