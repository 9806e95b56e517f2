Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' Base for Access databases reached through OLE DB. Derived classes must set ConnectionString
''' before the first DBConn call, because the connection is built once and then reused.
''' </summary>
Public MustInherit Class OleDbDatabase
    Inherits BaseDatabase

    Public Sub New()
    End Sub

    Public Overrides Function DBConn() As System.Data.IDbConnection
        ' The connection is created on first use and shared by every command after that. It is not
        ' opened here, so only construction errors, such as a malformed connection string, are
        ' wrapped by this Catch.
        If _DBConn Is Nothing Then
            Try
                _DBConn = New System.Data.OleDb.OleDbConnection(ConnectionString)
            Catch ex As Exception
                Throw New Exception("Could not connect to database: " & ex.Message)
            End Try
        End If
        Return _DBConn
    End Function
#Region "ISystemObjects Members"

    ''' <summary>
    ''' Stored procedures, functions and triggers all return empty tables with the name, text and
    ''' length columns. Callers can then read them the same way as the views table.
    ''' </summary>
    Public Overrides Function db_GetStoredProcedures(Optional ByVal IgnoreSystemObjects As Boolean = True) As System.Data.DataTable
        Dim DT As New DataTable()
        DT.Columns.Add("name", GetType(String))
        DT.Columns.Add("text", GetType(String))
        DT.Columns.Add("length", GetType(Long))

        Return DT
    End Function

    Public Overrides Function db_GetFunctions() As System.Data.DataTable
        Dim DT As New DataTable()
        DT.Columns.Add("name", GetType(String))
        DT.Columns.Add("text", GetType(String))
        DT.Columns.Add("length", GetType(Long))

        Return DT
    End Function


    Public Overrides Function db_GetTriggers() As System.Data.DataTable
        Dim DT As New DataTable()
        DT.Columns.Add("name", GetType(String))
        DT.Columns.Add("text", GetType(String))
        DT.Columns.Add("length", GetType(Long))

        Return DT
    End Function

    Public Overrides Function db_GetViews() As System.Data.DataTable
        ' The OLE DB views schema uses table_name and view_definition. These are renamed to name
        ' and text so the table matches the shape of the other object lists.
        Dim DT As DataTable = Me.GetSchema(System.Data.OleDb.OleDbSchemaGuid.Views)
        DT.Columns("table_name").ColumnName = "name"
        DT.Columns("view_definition").ColumnName = "text"
        DT.Columns.Add("length", GetType(Long))
        Dim DR As DataRow
        For Each DR In DT.Rows
            ' text becomes a full statement, and length is measured after the prefix is added. For
            ' example, view V1 with definition "SELECT 1" gives "create view [V1] as SELECT 1", so
            ' length is 28.
            DR("text") = "create view [" & CStr(DR("name")) & "] as " & CStr(DR("text"))
            DR("length") = CStr(DR("text")).Length
        Next
        Return DT
    End Function
    Public Overrides Function db_GetColumns(ByVal TableName As String, Optional ByVal OwnerName As String = "", Optional ByVal Columns As String = "") As System.Collections.ArrayList
        Dim AL As New ArrayList()

        Dim datatypeHash As New Hashtable
        Dim tablename2 As String = FormatTableName(TableName, OwnerName)
        ' The same query runs twice. The filled schema supplies key, length, autoincrement and
        ' nullability, while the reader supplies the provider type names.
        Dim DT As DataTable = Me.GetDT("select top 1 * from " & tablename2, True)
        Dim DR As Data.OleDb.OleDbDataReader = Nothing
        Try
            ' The reader holds the shared connection, so it is closed in Finally even when reading
            ' the names fails.
            DR = DirectCast(Me.GetDR("select top 1 * from " & tablename2), Data.OleDb.OleDbDataReader)
            Dim i As Integer
            For i = 0 To DR.FieldCount - 1
                datatypeHash(DR.GetName(i)) = DR.GetDataTypeName(i)
            Next
        Finally
            If DR IsNot Nothing AndAlso DR.IsClosed = False Then
                DR.Close()
            End If
        End Try
        For Each DC As DataColumn In DT.Columns
            Dim coltypeEnum As MSAccessColumnTypes = MSAccessColumnTypes.none
            ' There is no fallback here. A type name that is not a member of MSAccessColumnTypes
            ' makes Enum.Parse throw, and so does a column missing from the hash, which gives
            ' Nothing.
            coltypeEnum = CType([Enum].Parse(GetType(MSAccessColumnTypes), CStr(datatypeHash(DC.ColumnName))), MSAccessColumnTypes)
            Dim coltype As ColumnTypes = ColumnTypes.none
            ' This cast maps by underlying numeric value, so it relies on MSAccessColumnTypes and
            ' ColumnTypes sharing values.
            coltype = CType(coltypeEnum, ColumnTypes)
            ' When the table has no primary key, PrimaryKey is empty and this is False.
            Dim primaryKey As Boolean = -1 <> Array.IndexOf(DT.PrimaryKey, DC)
            Dim col As New Column(DBProviders.MSAccess, DC.ColumnName, coltype, primaryKey, DC.MaxLength, DC.AutoIncrement, DC.AllowDBNull, False, "", "")
            AL.Add(col)
        Next
        AL.Sort(New Column.ColumnComparer)
        Return AL
    End Function

#End Region

    Public Overrides Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As System.Data.DataTable


        'Create a command (connection)
        Dim DBCommand As New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))

        'Create a new dataset
        Dim DT As New DataTable()

        'Create the data adapter
        Dim DBadapter As New OleDb.OleDbDataAdapter(DBCommand)

        If FillSchema = True Then
            ' FillSchema must run before Fill so that the table carries the source key, MaxLength,
            ' AutoIncrement and AllowDBNull that db_GetColumns reads.
            DBadapter.FillSchema(DT, SchemaType.Source)
        End If

        'Fill the dataset with data
        DBadapter.Fill(DT)

        Return DT

    End Function
    ''' <summary>
    ''' Return a DBCommand based on the SQL provided
    ''' </summary>
    Public Overrides Function GetCmd(ByVal SQL As String) As System.Data.IDbCommand
        'Create a command (connection)
        Dim DBCommand As New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
        Return DBCommand
    End Function
    Public Function GetSchema(ByVal Schema As System.Guid) As System.Data.DataTable
        Dim SchemaTable As System.Data.DataTable = DirectCast(DBConn(), OleDb.OleDbConnection).GetOleDbSchemaTable(Schema, Nothing)
        Return SchemaTable
    End Function
    Public Overrides Function db_GetPrimaryKeys(Optional ByVal TableNameFieldName As String = "table_name", Optional ByVal IndexNameFieldName As String = "index_name", Optional ByVal PrimaryKeyFieldName As String = "primary_key") As System.Data.DataTable
        Dim DT As System.Data.DataTable = Me.GetSchema(System.Data.OleDb.OleDbSchemaGuid.Indexes)
        DT.Columns("table_name").ColumnName = TableNameFieldName
        DT.Columns("index_name").ColumnName = IndexNameFieldName
        DT.Columns("primary_key").ColumnName = PrimaryKeyFieldName
        Return DT
    End Function

    Public Overrides Function db_GetIndexes(ByVal Tablename As String) As System.Data.DataTable
        Dim DT As System.Data.DataTable = New System.Data.DataTable()
        DT.Columns.Add("table_name", GetType(String))
        DT.Columns.Add("index_name", GetType(String))
        DT.Columns.Add("column_names", GetType(String))
        DT.Columns.Add("IsClustered", GetType(Boolean))
        DT.Columns.Add("IsNonClustered", GetType(Boolean))
        DT.Columns.Add("IsUnique", GetType(Boolean))
        DT.Columns.Add("IgnoreDuplicateKeys", GetType(Boolean))
        Return DT
    End Function

    Public Overrides Function db_GetTables() As System.Data.DataTable
        Dim SQL As String
        ' Set MSysObjects permissions. (Tools->Security->User+Group permissions)
        ' MSysObjects -- Read Design (checkbox), OK, open, save
        SQL = "select '' as ownername, Name as tablename from MSysObjects where type=1 and Mid([name],1,4)<>""MSys"" order by Name"
        Return GetDT(SQL)


    End Function

    Public Function GetDS(ByVal SQL As String) As System.Data.DataSet
        'Create a command (connection)
        Dim DBCommand As New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
        'Create a new dataset
        Dim DS As New DataSet

        'Create the data adapter
        Dim DBadapter As New OleDb.OleDbDataAdapter(DBCommand)

        'Fill the dataset with data
        DBadapter.Fill(DS)


        Return DS
    End Function


    'Execute the SQL and return the resultset via a DataReader.  Note that
    'the connection remains open and the caller should explicity close the
    'datareader to properly release the connection.
    Public Overrides Function GetDR(ByVal SQL As String) As System.Data.IDataReader
        Dim DBCommand As New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
        Dim DR As OleDb.OleDbDataReader = DBCommand.ExecuteReader()
        Return DR
    End Function

    Public Overrides Function GetScalar(ByVal SQL As String) As Object
        Dim DBCommand As New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
        Return DBCommand.ExecuteScalar()
    End Function

    Public Overrides Sub RunSQL(ByVal SQL As String)
        Dim DBCommand As OleDb.OleDbCommand = Nothing
        Try

            DBCommand = New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
            DBCommand.ExecuteNonQuery()

        Catch ex As Exception
            Throw New Exception("Could not query database: " & ex.Message)
        Finally
            If DBCommand IsNot Nothing Then DBCommand.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Run the insert or update SQL of the updater and return the highest primary key value.
    ''' </summary>
    ''' <remarks>Returns the current identity number.</remarks>
    Public Overloads Function RunSQL(ByVal DBU As DBUpdater) As Integer
        Dim DBCommand As OleDb.OleDbCommand = Nothing
        Try
            Dim SQL As String
            ' An empty WhereClause means insert; anything else means update.
            If DBU.WhereClause = "" Then
                SQL = DBU.InsertSQL()
            Else
                SQL = DBU.UpdateSQL()
            End If
            DBCommand = New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
            DBCommand.ExecuteNonQuery()
            Dim newpk As Integer
            If DBU.PrimaryKeyName <> "" Then
                ' This returns the inserted row's identity, or after an update the key of the row
                ' the WhereClause selects. When PrimaryKeyName is empty the result is 0, and when
                ' no row is selected CInt of DBNull throws, which is wrapped below.
                SQL = If(DBU.WhereClause = "", "select @@identity", "select max(" & DBU.PrimaryKeyName & ") from " & DBU.TableName & " where " & DBU.WhereClause)
                DBCommand.Dispose()
                DBCommand = New OleDb.OleDbCommand(SQL, DirectCast(DBConn(), OleDb.OleDbConnection))
                newpk = CInt(DBCommand.ExecuteScalar)
            End If
            Return newpk
        Catch ex As Exception
            ' Only the message is kept. The original exception type and stack are not attached.
            Throw New Exception("Could not query database: " & ex.Message)
        Finally
            If DBCommand IsNot Nothing Then DBCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Override for databases needing special handling of column names (i.e. [], ``, etc)
    ''' </summary>
    Public Overrides Function FormatColumnName(ByVal ColumnName As String) As String
        'Take anything off
        ColumnName = ColumnName.TrimStart("["c).TrimEnd("]"c)
        ' Brackets are stripped first so they are not doubled: both "Name" and "[Name]" give
        ' "[Name]".
        Dim formattedColName As String = String.Format("[{0}]", ColumnName)
        Return formattedColName
    End Function

    ''' <summary>
    ''' Format field values for insertion into a database.  Override if database
    ''' needs special formatting.
    ''' </summary>
    Public Overrides Function FormatFieldValue(ByVal FieldValue As String, ByVal FieldType As ColumnTypes) As String
        'Replace any apostrophies with two apostrophies
        FieldValue = FieldValue.Replace("'", "''")
        ' Apostrophes are doubled before the type switch, so O'Brien becomes 'O''Brien' for text
        ' types.
        Select Case FieldType
            Case ColumnTypes.char, ColumnTypes.nvarchar, ColumnTypes.text, ColumnTypes.varchar, ColumnTypes.ntext, ColumnTypes.nchar
                Return "'" & FieldValue & "'"
            Case ColumnTypes.datetime, ColumnTypes.smalldatetime
                ' Access date literal. CDate parses with the current culture and throws when the
                ' text is not a date. The time is written on a 24-hour clock whatever the culture.
                Return "#" & CDate(FieldValue).ToString("yyyy-MM-dd H:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
            Case Else
                ' Every other type is inserted without quotes when it is a number, True or False.
                Return NumberOrQuoted(FieldValue)
        End Select
    End Function

    ''' <summary>
    ''' Override for databases needing special handling of table names (i.e. [], ``, etc)
    ''' </summary>
    Public Overrides Function FormatTableName(ByVal TableName As String, Optional ByVal OwnerName As String = "") As String
        'returns  [TABLENAME]
        Return "[" & TableName.TrimStart("["c).TrimEnd("]"c) & "]"
    End Function

    Public Overrides Function db_GetCreateTableSql(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As String
        Return Nothing
    End Function
End Class
