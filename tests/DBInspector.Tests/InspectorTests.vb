''' <summary>
''' The branches the compare rests on: column matching, index and key SQL, the text-based compare,
''' Sql Server column SQL, the command line profile and the mirrored data of mapped tables. Sql
''' Server can't run here, so the inspectors are filled in memory.
''' </summary>
Public Class InspectorTests

    ''' <summary>
    ''' Builds a Sql Server column that is not an identity column, with nullability, key and
    ''' provider given as arguments.
    ''' </summary>
    Private Shared Function Col(ByVal Name As String, ByVal Type As ColumnTypes, ByVal Size As Long, Optional ByVal Nullable As Boolean = False, Optional ByVal Key As Boolean = False, Optional ByVal Provider As DBProviders = DBProviders.MSSQLServer) As Column
        Return New Column(Provider, Name, Type, Key, Size, False, Nullable, False, "", "")
    End Function

    <Fact>
    Public Sub ColumnMatchesComparesWhatBothProvidersShare()
        Dim Note As Column = Col("Note", ColumnTypes.varchar, 50)
        Dim Price As Column = Col("Price", ColumnTypes.decimal, 9)
        Price.Precision = 10
        Price.Scale = 2
        Dim T As Table = EngineTests.Tbl("Orders", Note, Price)

        ' Column names are matched without regard to case.
        Assert.Same(Note, T.ColumnMatches(Col("NOTE", ColumnTypes.varchar, 50)))
        ' For the same provider, a difference in nullability means no match.
        Assert.Null(T.ColumnMatches(Col("Note", ColumnTypes.varchar, 50, Nullable:=True)))
        ' When the sought column is from Access, nullability is not compared.
        Assert.Same(Note, T.ColumnMatches(Col("Note", ColumnTypes.varchar, 50, Nullable:=True, Provider:=DBProviders.MSAccess)))
        ' A different size means no match. A size of -1 matches any size, as at 581, and a MySql
        ' column ignores size, as at 582.
        Assert.Null(T.ColumnMatches(Col("Note", ColumnTypes.varchar, 100)))
        Assert.Same(Note, T.ColumnMatches(Col("Note", ColumnTypes.varchar, -1)))
        Assert.Same(Note, T.ColumnMatches(Col("Note", ColumnTypes.varchar, 100, Provider:=DBProviders.MySql)))

        ' For a decimal column, precision and scale must both match: scale 3 fails, and so does
        ' precision 12.
        Dim Sought As Column = Col("Price", ColumnTypes.decimal, 9)
        Sought.Precision = 10
        Sought.Scale = 2
        Assert.Same(Price, T.ColumnMatches(Sought))
        Sought.Scale = 3
        Assert.Null(T.ColumnMatches(Sought))
        Sought.Scale = 2
        Sought.Precision = 12
        Assert.Null(T.ColumnMatches(Sought))
    End Sub

    <Fact>
    Public Sub IndexSqlCarriesItsOptions()
        ' The three indexes differ only in their flag arguments, which map to the CLUSTERED,
        ' NONCLUSTERED, UNIQUE and IGNORE_DUP_KEY options in the assertions below.
        Dim Unique As New Index("Orders", "IX_Code", False, True, True, True, New ArrayList({"Code", "[Region]"}))
        Dim WasNonClustered As New Index("Orders", "IX_Code", False, True, False, False, New ArrayList({"Code"}))
        Dim WasClustered As New Index("Orders", "IX_Code", True, False, False, False, New ArrayList({"Code"}))

        ' Column names are bracketed, and [Region] is not bracketed twice. With no existing index,
        ' no DROP_EXISTING is added.
        Assert.Equal("CREATE UNIQUE NONCLUSTERED INDEX [IX_Code] ON [Orders] ([Code], [Region]) WITH IGNORE_DUP_KEY", Unique.GenerateCreateIndexSql(Nothing))
        ' Replacing a nonclustered index puts DROP_EXISTING first in the WITH list.
        Assert.Equal("CREATE UNIQUE NONCLUSTERED INDEX [IX_Code] ON [Orders] ([Code], [Region]) WITH DROP_EXISTING, IGNORE_DUP_KEY", Unique.GenerateCreateIndexSql(WasNonClustered))
        ' Replacing a clustered index with a nonclustered one gets no DROP_EXISTING. The compare
        ' at 641 drops and recreates instead.
        Assert.Equal("CREATE UNIQUE NONCLUSTERED INDEX [IX_Code] ON [Orders] ([Code], [Region]) WITH IGNORE_DUP_KEY", Unique.GenerateCreateIndexSql(WasClustered))
        Assert.Equal("CREATE CLUSTERED INDEX [IX_Code] ON [Orders] ([Code])", WasClustered.GenerateCreateIndexSql(Nothing))
        ' A clustered index replacing a nonclustered one does use DROP_EXISTING.
        Assert.Equal("CREATE CLUSTERED INDEX [IX_Code] ON [Orders] ([Code]) WITH DROP_EXISTING", WasClustered.GenerateCreateIndexSql(WasNonClustered))
    End Sub

    <Fact>
    Public Sub CompareReplacesChangedKeysAndIndexes()
        Dim E As Engine = EngineTests.SqlServerEngine(New MSSqlServer(), New MSSqlServer())
        With E.Inspector1
            ' In the source, Orders has a key on both Id and Code, while in the destination only
            ' Id is a key column. Order Items exists only in the source, and no key index is
            ' listed for it.
            .Tables.Add(EngineTests.Tbl("Orders", Col("Id", ColumnTypes.int, 4, Key:=True), Col("Code", ColumnTypes.varchar, 10, Key:=True)))
            .Tables.Add(EngineTests.Tbl("Customers", Col("Id", ColumnTypes.int, 4, Key:=True)))
            .Tables.Add(EngineTests.Tbl("Order Items", Col("Id", ColumnTypes.int, 4, Key:=True)))
            .PrimaryKeys.Add(New Index("Orders", "PK_Orders", True))
            .PrimaryKeys.Add(New Index("Customers", "PK_Customers", True))
            .Indexes.Add(New Index("Orders", "IX_Code", False, True, False, False, New ArrayList({"Code"})))
            .Indexes.Add(New Index("Customers", "IX_Id", False, True, False, False, New ArrayList({"Id"})))
        End With
        With E.Inspector2
            .Tables.Add(EngineTests.Tbl("Orders", Col("Id", ColumnTypes.int, 4, Key:=True), Col("Code", ColumnTypes.varchar, 10)))
            .Tables.Add(EngineTests.Tbl("Customers", Col("Id", ColumnTypes.int, 4, Key:=True)))
            .PrimaryKeys.Add(New Index("Orders", "PK_Orders", True))
            .PrimaryKeys.Add(New Index("Customers", "PK_Customers", True))
            ' The destination's IX_Code is clustered and the source's is not, which gives a DROP
            ' INDEX followed by a CREATE.
            .Indexes.Add(New Index("Orders", "IX_Code", True, False, False, False, New ArrayList({"Code"})))
            .Indexes.Add(New Index("Customers", "IX_Id", False, True, False, False, New ArrayList({"Id"})))
        End With

        E.Compare(True)

        Dim Key As SqlCommand = EngineTests.Find(E.Inspector2, "Update Orders primary key")
        Assert.Equal(SqlCommand.SqlCommandTypes.UpdatePrimaryKey, Key.Type)
        ' The key is dropped and added again, and the key column names are written in lower case
        ' inside the brackets.
        Assert.Equal(New Object() {"ALTER TABLE [dbo].[Orders] DROP CONSTRAINT PK_Orders;", "ALTER TABLE [dbo].[Orders] ADD CONSTRAINT PK_Orders PRIMARY KEY([id],[code]);"}, Key.SQL.ToArray())
        Assert.Equal("The current key is PK_Orders", Key.DescriptionOfCurrentObject.ToString())
        Dim NewKey As SqlCommand = EngineTests.Find(E.Inspector2, "Create Order Items primary key")
        Assert.Equal(SqlCommand.SqlCommandTypes.CreatePrimaryKey, NewKey.Type)
        ' The new key is named PK_ followed by the table name, with its space turned into an
        ' underscore.
        Assert.Equal("PK_Order_Items", NewKey.ObjectName)
        Assert.Equal(New Object() {"ALTER TABLE [dbo].[Order Items] ADD CONSTRAINT PK_Order_Items PRIMARY KEY([id]);"}, NewKey.SQL.ToArray())

        Dim Rebuilt As SqlCommand = EngineTests.Find(E.Inspector2, "Update index Orders.IX_Code")
        Assert.Equal(New Object() {"DROP INDEX [Orders].[IX_Code]", "CREATE NONCLUSTERED INDEX [IX_Code] ON [Orders] ([Code])"}, Rebuilt.SQL.ToArray())
        Assert.Equal("CREATE CLUSTERED INDEX [IX_Code] ON [Orders] ([Code])", Rebuilt.DescriptionOfCurrentObject.ToString())
        ' Customers is the same on both sides; the new table is created, so 4 commands in all.
        Assert.Equal(4, E.Inspector2.PendingSql.Count)
        Assert.NotNull(EngineTests.Find(E.Inspector2, "Create table Order Items"))
        ' Running Compare again gives the same count, so the pending commands are rebuilt each
        ' time instead of added to.
        E.Compare(True)
        Assert.Equal(4, E.Inspector2.PendingSql.Count)
    End Sub

    <Fact>
    Public Sub TextCompareTreatsCreateAndAlterAlike()
        Dim E As Engine = EngineTests.SqlServerEngine(New MSSqlServer(), New MSSqlServer())
        ' pSame differs only in CREATE against ALTER, letter case, leading spaces and the trailing
        ' CrLf, and vSame differs only in the same way. Neither gives a command, so only tAudit,
        ' fNew and pShort give the three commands.
        E.Inspector1.StoredProcedures.Add(New StoredProcedure("pSame", "create procedure pSame as select 1", 33))
        E.Inspector2.StoredProcedures.Add(New StoredProcedure("pSame", "  ALTER PROCEDURE pSame as select 1" & vbCrLf, 35))
        E.Inspector1.Views.Add(New View("vSame", "create view vSame as select 1 as a", 34))
        E.Inspector2.Views.Add(New View("vSame", "ALTER VIEW vSame as select 1 as a", 33))
        E.Inspector1.Triggers.Add(New Trigger("tAudit", "create trigger tAudit on Orders for insert as select 1", 52))
        E.Inspector2.Triggers.Add(New Trigger("tAudit", "create trigger tAudit on Orders for update as select 1", 52))
        E.Inspector1.Functions.Add(New UserDefinedFunction("fNew", "CREATE FUNCTION fNew() RETURNS INT AS BEGIN RETURN 1 END", 55))
        E.Inspector1.StoredProcedures.Add(New StoredProcedure("pShort", "create proc pShort as select 1", 30))

        E.Compare(True)

        ' The short form "create proc" is still recognised as a stored procedure.
        Assert.Equal(SqlCommand.SqlCommandTypes.CreateStoredProcedure, EngineTests.Find(E.Inspector2, "Create stored procedure pShort").Type)
        Assert.Equal(3, E.Inspector2.PendingSql.Count)
        Dim Trig As SqlCommand = EngineTests.Find(E.Inspector2, "Update trigger tAudit")
        Assert.Equal(SqlCommand.SqlCommandTypes.UpdateTrigger, Trig.Type)
        ' The source's "create trigger" becomes ALTER TRIGGER, and the rest of its text is kept.
        Assert.Equal("ALTER TRIGGER tAudit on Orders for insert as select 1", Trig.SQL(0))
        Assert.Equal("create trigger tAudit on Orders for update as select 1", Trig.DescriptionOfCurrentObject.ToString())
        Dim Func As SqlCommand = EngineTests.Find(E.Inspector2, "Create function fNew")
        Assert.Equal(SqlCommand.SqlCommandTypes.CreateFunction, Func.Type)
        Assert.Equal(New Object() {"CREATE FUNCTION fNew() RETURNS INT AS BEGIN RETURN 1 END"}, Func.SQL.ToArray())
        ' A new object has no current object, so its description is empty.
        Assert.Equal("", Func.DescriptionOfCurrentObject.ToString())
    End Sub

    <Fact>
    Public Sub SqlServerDescribesColumnsAndReplacesDefaults()
        Dim I As New MSSqlInspector(New MSSqlServer())
        ' The description ends with a space after NULL or NOT NULL.
        Assert.Equal("[Email] VARCHAR(100) NULL ", I.GetDBColumnDescription(Col("Email", ColumnTypes.varchar, 100, Nullable:=True)))
        Dim Price As Column = Col("Price", ColumnTypes.decimal, 9)
        ' A decimal with no precision set is written without parentheses. With precision and scale
        ' set it becomes DECIMAL(10,2).
        Assert.Equal("[Price] DECIMAL NOT NULL ", I.GetDBColumnDescription(Price))
        Price.Precision = 10
        Price.Scale = 2
        Assert.Equal("[Price] DECIMAL(10,2) NOT NULL ", I.GetDBColumnDescription(Price))
        ' This column is built as a key and identity column and comes out as INT IDENTITY NOT
        ' NULL.
        Dim Id As New Column(DBProviders.MSSQLServer, "Id", ColumnTypes.int, True, 4, True, True, False, "", "")
        Assert.Equal("[Id] INT IDENTITY NOT NULL ", I.GetDBColumnDescription(Id))

        Dim Orders As Table = EngineTests.Tbl("Orders")
        ' Both sides have a default, under different constraint names. The destination's
        ' constraint is dropped before ALTER COLUMN, because Sql Server won't alter a column that
        ' has a default bound to it. The source's default is then added under its own name, with
        ' one pair of its outer parentheses removed.
        Dim Source As New Column(DBProviders.MSSQLServer, "Qty", ColumnTypes.smallint, False, 2, False, False, True, "(1)", "DF_Orders_Qty1")
        Dim Destination As New Column(DBProviders.MSSQLServer, "Qty", ColumnTypes.int, False, 4, False, False, True, "(0)", "DF_Orders_Qty")
        Dim Alter As New SqlCommand(SqlCommand.SqlCommandTypes.UpdateColumn, "Qty", "Update column Orders.Qty")
        I.GenerateAlterColumnSQL(Alter, Orders, Source, Destination)
        Assert.Equal(New Object() {
            "ALTER TABLE [dbo].[Orders] DROP CONSTRAINT [DF_Orders_Qty]",
            "ALTER TABLE [dbo].[Orders] ALTER COLUMN [Qty] SMALLINT NOT NULL ;",
            "ALTER TABLE [dbo].[Orders] ADD CONSTRAINT [DF_Orders_Qty1] DEFAULT (1) FOR [Qty]"}, Alter.SQL.ToArray())
        Dim NoDefaults As New SqlCommand(SqlCommand.SqlCommandTypes.UpdateColumn, "Qty", "Update column Orders.Qty")
        ' Without defaults only the ALTER COLUMN is generated.
        I.GenerateAlterColumnSQL(NoDefaults, Orders, Col("Qty", ColumnTypes.smallint, 2), Col("Qty", ColumnTypes.int, 4))
        Assert.Equal(New Object() {"ALTER TABLE [dbo].[Orders] ALTER COLUMN [Qty] SMALLINT NOT NULL ;"}, NoDefaults.SQL.ToArray())
    End Sub

    <Fact>
    Public Sub AccessFormInspectorGivesEachTypeAndDropsAKeyTheSourceLacks()
        ' The DBInspector.Inspector classes take .NET types rather than ColumnTypes. The Access
        ' table script maps Decimal to CURRENCY, Long to BIGINT, Single to REAL, Guid to
        ' UNIQUEIDENTIFIER and Byte() to LONGBINARY.
        Dim Source As New DBInspector.Inspector(DBInspector.DBEntities.DBProviders.MSAccess)
        Dim Target As New DBInspector.Inspector(DBInspector.DBEntities.DBProviders.MSAccess)
        Dim Amounts As New DBInspector.DBEntities.Table("Amounts")
        Dim Types() As Type = {GetType(Decimal), GetType(Double), GetType(Long), GetType(Single), GetType(Byte), GetType(Guid), GetType(Byte())}
        For I As Integer = 0 To Types.Length - 1
            Amounts.Columns.Add(New DBInspector.DBEntities.Column("C" & I, Types(I), False, -1, False))
        Next
        Source.Tables.Add(Amounts)
        ' Both sides get a Log table, and its Id column's third argument is True only on the
        ' target side.
        For Each Side As DBInspector.Inspector In {Source, Target}
            Dim Log As New DBInspector.DBEntities.Table("Log")
            Log.Columns.Add(New DBInspector.DBEntities.Column("Id", GetType(Integer), Side Is Target, 4, False))
            Side.Tables.Add(Log)
        Next
        ' Only the target has PK_Log, so the compare drops it. The description names an empty new
        ' key, which leaves two spaces, followed by the previous key column.
        Target.PrimaryKeys.Add(New DBInspector.DBEntities.Index("Log", "PK_Log", True))

        ' The commands are put on Target, the inspector passed in.
        Source.Compare(Target)

        Dim Sql As New Dictionary(Of String, String())
        For Each Cmd As DBInspector.DBEntities.SqlCommand In Target.PendingSql
            ' Commands are keyed by description, so a later command with the same description
            ' would replace an earlier one.
            Sql(Cmd.Description) = Cmd.SQL.Cast(Of String).ToArray()
        Next
        Assert.Equal({"CREATE TABLE [Amounts](" & vbCrLf & "[C0] CURRENCY," & vbCrLf & "[C1] DOUBLE," & vbCrLf & "[C2] BIGINT," & vbCrLf & "[C3] REAL," & vbCrLf & "[C4] BYTE," & vbCrLf & "[C5] UNIQUEIDENTIFIER," & vbCrLf & "[C6] LONGBINARY" & vbCrLf & ");"}, Sql("Create table Amounts"))
        Assert.Equal({"ALTER TABLE [Log] DROP CONSTRAINT PK_Log;"}, Sql("Update Log primary key to  (previously [Id])"))
    End Sub

    ''' <summary>A Sql Server whose Notes table's schema and system rows are held in memory.</summary>
    Private Class NotesServer
        Inherits MSSqlServer

        ''' <summary>
        ''' Only the exact "select top 1" query gets the typed Id and Body columns. Any other SQL
        ''' gets the hand-made system rows, one per column.
        ''' </summary>
        Public Overrides Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As DataTable
            Dim DT As New DataTable
            If SQL = "select top 1 * from [dbo].[Notes]" Then
                DT.Columns.Add("Id", GetType(Integer))
                DT.Columns.Add("Body", GetType(String))
                Return DT
            End If
            For Each Name As String In {"column_name", "data_type", "Prec", "Scale", "fld_len", "Has_Default", "Default_Value", "Default_Constraint_Name"}
                DT.Columns.Add(Name, GetType(Object))
            Next
            ' Id has a default ((0)) named DF_Notes_Id. Body is nvarchar with length -1 and no
            ' default.
            DT.Rows.Add("Id", "int", 10, 0, 4, 1, "((0))", "DF_Notes_Id")
            DT.Rows.Add("Body", "nvarchar", 0, 0, -1, 0, DBNull.Value, DBNull.Value)
            Return DT
        End Function
    End Class

    <Fact>
    Public Sub SqlServerReadsColumnsWithAndWithoutDefaults()
        Dim Columns As ArrayList = New NotesServer().db_GetColumns("Notes", "dbo")
        Dim Id As Column = Columns(0)
        Assert.True(Id.HasDefault)
        ' Passing True returns the constraint name wrapped in brackets.
        Assert.Equal("[DF_Notes_Id]", Id.DefaultConstraintName(True))
        Dim Body As Column = Columns(1)
        Assert.Equal(ColumnTypes.nvarchar, Body.SQLColumnType)
        Assert.False(Body.HasDefault)
        ' A length of -1 is kept as the MaxLength, not turned into a size.
        Assert.Equal(-1L, Body.MaxLength)
    End Sub

    <Fact>
    Public Sub ProfileReadsTheCommandLine()
        Dim Log As New StringWriter
        Dim Listener As New TextWriterTraceListener(Log)
        Trace.Listeners.Add(Listener)
        Dim P As Profile
        Try
            ' Flags are read without regard to case, and the quoted value "db one" loses its
            ' quotes. With no -type given, the profile is Sql Server. The traced command line
            ' masks the password.
            P = Profile.LoadFromCommandLine({"-SourceServer", """db one""", "-sourcedatabase", "Sales", "-destinationserver", "db2", "-destinationdatabase", "Sales", "-sourceusername", "sa", "-sourcepassword", "s3cret"}, True, True)
        Finally
            Trace.Listeners.Remove(Listener)
        End Try
        Assert.Contains("-sourceusername sa -sourcepassword *****", Log.ToString())
        Assert.DoesNotContain("s3cret", Log.ToString())
        Assert.Equal("s3cret", P.Source.MsSqlPassword)
        Assert.Equal(ConnectionSettings.ProfileTypes.SqlServer, P.Type)
        Assert.Equal("db one", P.Source.MsSqlServer)
        Assert.Equal("db2", P.Destination.MsSqlServer)
        ' The type is matched without regard to case, and the file path loses its quotes.
        Dim A As Profile = Profile.LoadFromCommandLine({"-type", "msACCESS", "-sourcefile", """C:\data\a.mdb"""}, True, False)
        Assert.Equal(ConnectionSettings.ProfileTypes.MSAccess, A.Type)
        Assert.Equal("C:\data\a.mdb", A.Source.MsAccessFile)

        ' Runs LoadFromCommandLine expecting a plain Exception and returns its message.
        Dim Failure = Function(ByVal Args As String(), ByVal SourceRequired As Boolean, ByVal DestinationRequired As Boolean) Assert.Throws(Of Exception)(Sub() Profile.LoadFromCommandLine(Args, SourceRequired, DestinationRequired)).Message
        Assert.Equal("An unrecognized type was provided. Please use one of: MSAccess, SqlServer, MySql", Failure({"-type", "oracle"}, False, False))
        ' MySql is a known type but is refused on the command line.
        Assert.Equal("Sorry, the 'MySql' connection type is not supported", Failure({"-type", "mysql"}, False, False))
        ' The message lists all of a side's required flags, including the -sourceserver that was
        ' given.
        Assert.Equal("Sql Server command lines must include the following flags: -sourceserver -sourcedatabase", Failure({"-sourceserver", "db1"}, True, False))
        Assert.Equal("Sql Server command lines must include the following flags: -destinationserver -destinationdatabase", Failure({"-destinationserver", "db1"}, False, True))
        ' For Access, each required side needs its own file flag.
        Assert.Equal("MS Access command lines must include the following flags: -sourcefile", Failure({"-type", "MSAccess"}, True, False))
        Assert.Equal("MS Access command lines must include the following flags: -destinationfile", Failure({"-type", "MSAccess", "-sourcefile", "a.mdb"}, True, True))
    End Sub

    ''' <summary>A Sql Server whose dbo.Countries table is held in memory.</summary>
    Private Class CountriesServer
        Inherits MSSqlServer
        ''' <summary>
        ''' These rows are what every GetDT call returns a copy of.
        ''' </summary>
        Private ReadOnly Countries As New DataTable

        Public Sub New(ByVal ParamArray Rows() As String)
            Countries.Columns.Add("Code", GetType(String))
            Countries.Columns.Add("Name", GetType(String))
            Countries.Columns.Add("Population", GetType(Integer))
            ' Each row is split on |, and an empty third field becomes DBNull, so AQ has no
            ' population.
            For Each Row As String In Rows
                Dim Values As New ArrayList(Row.Split("|"c))
                If Values(2) = "" Then Values(2) = DBNull.Value
                Countries.Rows.Add(Values.ToArray())
            Next
        End Sub

        Public Overrides Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As DataTable
            ' Any other query throws, so the test fails if the mirror reads the table any other
            ' way. The copy keeps callers from changing the stored rows.
            If SQL <> "select * from [dbo].[Countries]" Then Throw New ArgumentException(SQL)
            Return Countries.Copy()
        End Function

        Public Overrides Function db_GetColumns(ByVal TableName As String, Optional ByVal OwnerName As String = "", Optional ByVal Columns As String = "") As ArrayList
            ' The column names are in mixed case, and the mirror's INSERT writes them as given but
            ' lower-cased inside brackets.
            Return New ArrayList({New Column("code", ColumnTypes.char, True), New Column("NAME", ColumnTypes.nvarchar, False), New Column("population", ColumnTypes.int, False)})
        End Function
    End Class

    ''' <summary>
    ''' Registers dbo.Countries as a mapped table, runs the compare and returns the destination
    ''' inspector, which holds the commands.
    ''' </summary>
    Private Shared Function MirrorCountries(ByVal Source As CountriesServer, ByVal Destination As CountriesServer) As BaseInspector
        Dim E As Engine = EngineTests.SqlServerEngine(Source, Destination)
        Dim Countries As New Profile.MappedTable
        Countries.Name = "Countries"
        Countries.Owner = "dbo"
        E.CurrentProfile.MappingTables.Add(Countries)
        E.Compare(True)
        Return E.Inspector2
    End Function

    <Fact>
    Public Sub CompareMirrorsMappedTablesMissingRows()
        Dim NZ As String = "NZ|New Zealand|5100000"
        Dim CI As String = "CI|Côte d'Ivoire|26000000"
        Dim AQ As String = "AQ|Antarctica|"

        ' The destination lacks CI and AQ. The mirror deletes every row and inserts all source
        ' rows in source order, including NZ, which was already there. Quotes are doubled, numbers
        ' are bare, and DBNull becomes NULL.
        Dim Destination As BaseInspector = MirrorCountries(New CountriesServer(NZ, CI, AQ), New CountriesServer(NZ))
        Assert.Equal(1, Destination.PendingSql.Count)
        Dim Mirror As SqlCommand = EngineTests.Find(Destination, "Mirror data in Countries table")
        Assert.Equal(SqlCommand.SqlCommandTypes.MirrorData, Mirror.Type)
        Assert.Equal(New Object() {
            "delete from [dbo].[Countries]",
            "insert into [dbo].[Countries]([code], [name], [population]) values ('NZ', 'New Zealand', 5100000)",
            "insert into [dbo].[Countries]([code], [name], [population]) values ('CI', 'Côte d''Ivoire', 26000000)",
            "insert into [dbo].[Countries]([code], [name], [population]) values ('AQ', 'Antarctica', NULL)"}, Mirror.SQL.ToArray())

        ' When the destination already has every source row, no command is made, even though it
        ' holds an extra row, CI.
        Assert.Empty(MirrorCountries(New CountriesServer(NZ), New CountriesServer(CI, NZ)).PendingSql)
    End Sub

End Class
