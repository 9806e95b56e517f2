Imports System.ComponentModel
Imports System.Windows.Forms
Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' Connection details for a SQL Server database. It also reads schema information from the
''' system tables and formats names and values for SQL.
''' </summary>
Public Class MSSqlServer
    Inherits BaseDatabase

    Public ServerName As String
    Public DatabaseName As String
    Public UserName As String
    Public Password As String
    Public ApplicationName As String

    Public Sub New()
        ' Nothing
    End Sub

    ''' <summary>
    ''' Builds the connection string from its parts. Values are inserted as given, with no
    ''' quoting.
    ''' </summary>
    Public Sub New(ByVal ServerName As String, ByVal DatabaseName As String, ByVal UserName As String, ByVal Password As String, Optional ByVal ApplicationName As String = "")
        Me.ServerName = ServerName
        Me.DatabaseName = DatabaseName
        Me.UserName = UserName
        Me.Password = Password
        Me.ApplicationName = ApplicationName

        Dim ConnString As String = "Server=" & ServerName & ";Database=" & DatabaseName & ";"
        ' An empty user name selects Windows authentication. In that case Password is not
        ' written into the string.
        If UserName <> "" Then
            ConnString &= "User Id=" & UserName & ";Password=" & Password & ";"
        Else
            ConnString &= "Trusted_Connection=True;"
        End If
        If ApplicationName <> "" Then
            ConnString &= "Application Name=" & ApplicationName & ";"
        End If
        MyBase.ConnectionString = ConnString
    End Sub

    ''' <summary>
    ''' Parses the parts back out of the string. Any key that is not present leaves its field as
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal ConnString As String)
        MyBase.ConnectionString = ConnString
        Me.ServerName = GetConnectionStringComponent("server")
        Me.DatabaseName = GetConnectionStringComponent("database")
        Me.UserName = GetConnectionStringComponent("user id")
        Me.Password = GetConnectionStringComponent("password")
        Me.ApplicationName = GetConnectionStringComponent("application name")
    End Sub

    ''' <summary>
    ''' Keys are matched without regard to case, but only by the exact names passed in. A value
    ''' that itself contains "=" splits into more than two parts and is skipped, so Nothing is
    ''' returned for it.
    ''' </summary>
    Private Function GetConnectionStringComponent(ByVal ComponentName As String) As String
        ComponentName = ComponentName.ToLower
        For Each p As String In ConnectionString.Split(";"c)
            p = p.Trim
            Dim o As String() = p.Split("="c)
            If o.Length = 2 AndAlso o(0).ToLower.Trim = ComponentName Then
                Return Trim(o(1))
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a command object of type SqlCommand, with the given connection object
    ''' </summary>
    ''' <param name="SQL">The SQL to use.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetCmd(ByVal SQL As String) As System.Data.IDbCommand
        Return New System.Data.SqlClient.SqlCommand(SQL, DBConn)
    End Function

    ''' <summary>
    ''' The connection is created on first use and then shared by every command. It is not
    ''' opened here.
    ''' </summary>
    Public Overrides Function DBConn() As System.Data.IDbConnection
        If _DBConn Is Nothing Then
            Try
                _DBConn = New System.Data.SqlClient.SqlConnection(ConnectionString)
            Catch ex As Exception
                Throw New Exception("Could not connect to database: " & ex.Message)
            End Try
        End If
        Return _DBConn
    End Function

    ''' <summary>
    ''' Run the query on the database and returns the DataTable result.
    ''' </summary>
    ''' <param name="SQL">The SQL to run.</param>
    ''' <param name="FillSchema">Populates the DataTable object with the schema information before inserting the data.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As DataTable
        ' Fill opens and closes the connection itself when it is closed.
        Dim Cmd As New SqlClient.SqlCommand(SQL, DBConn)
        Dim DT As New DataTable
        Dim DA As New SqlClient.SqlDataAdapter(Cmd)
        If FillSchema Then DA.FillSchema(DT, SchemaType.Source)
        DA.Fill(DT)
        Return DT
    End Function

    ''' <summary>
    ''' Runs the supplied SQL and returns the value from the first column of the first row.
    ''' </summary>
    ''' <param name="SQL">The SQL to run.</param>
    ''' <param name="Conn">The SqlConnection to use.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetScalar(ByVal Conn As SqlClient.SqlConnection, ByVal SQL As String) As Object
        Dim Cmd As New SqlClient.SqlCommand(SQL, Conn)
        ' ExecuteScalar does not open the connection. Conn must already be open.
        GetScalar = Cmd.ExecuteScalar
    End Function

    ''' <summary>
    ''' Runs the supplied SQL and returns the value from the first column of the first row.
    ''' </summary>
    ''' <param name="SQL">The SQL to run.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GetScalar(ByVal SQL As String) As Object
        ' DBConn must already be open, because ExecuteScalar does not open it.
        Dim Cmd As New SqlClient.SqlCommand(SQL, DBConn)
        GetScalar = Cmd.ExecuteScalar
    End Function

    Public Overrides Function GetDR(ByVal SQL As String) As System.Data.IDataReader
        Dim Cmd As New SqlClient.SqlCommand(SQL, DBConn)
        ' The reader keeps the connection busy until it is closed.
        Return Cmd.ExecuteReader
    End Function

    Public Overrides Function db_GetColumns(ByVal TableName As String, Optional ByVal OwnerName As String = "", Optional ByVal Columns As String = "") As System.Collections.ArrayList
        Dim cols As New System.Collections.ArrayList
        Dim FullTableName As String = FormatTableName(TableName, OwnerName)

        Dim DT As DataTable
        Dim colDT As DataTable
        DT = Nothing

        ' Only the schema of this single row is used. It also supplies AutoIncrement and
        ' AllowDBNull for each column.
        DT = GetDT("select top 1 * from " & FullTableName, True) ' Fill the schema too, so we have PK info.
        ' Type details are looked up by bare table name. OwnerName is not used for this
        ' lookup.
        colDT = db_GetColumnsDT(TableName)
        For Each dc As DataColumn In DT.Columns
            Dim coltype As ColumnTypes = ColumnTypes.none
            Dim size As Integer = -1
            Dim defaultvalue As String = ""
            Dim has_default As Boolean = False
            Dim default_constraint_name As String = ""
            Dim precision As Double = -1
            Dim scale As Double = -1
            For Each dr As DataRow In colDT.Rows
                Dim colname As String = CType(dr("column_name"), String).ToLower
                ' Names are compared without regard to case.
                If colname = dc.ColumnName.ToLower Then
                    precision = CType(dr("Prec"), Double)
                    scale = CType(dr("Scale"), Double)
                    size = CType(dr("fld_len"), Integer)
                    has_default = CType(dr("Has_Default"), Boolean)
                    ' Both are null for a column without a default, and become "".
                    defaultvalue = dr("Default_Value").ToString
                    default_constraint_name = dr("Default_Constraint_Name").ToString
                    Dim datatype As String = CType(dr("data_type"), String)
                    Try
                        ' Enum.Parse is case-sensitive here. A type name that is not an exact
                        ' member is traced, and coltype stays none.
                        coltype = CType(System.[Enum].Parse(GetType(ColumnTypes), datatype), ColumnTypes)
                    Catch ex As System.Exception
                        System.Diagnostics.Trace.WriteLine("Column " & dc.ColumnName & " has an unrecognised data type '" & datatype & "'", "error")
                    End Try
                    ' syscolumns.length counts bytes, and these types use two bytes per
                    ' character. For example, a length of 100 becomes 50 characters. The -1 of
                    ' nvarchar(max) stays -1.
                    If (coltype = ColumnTypes.nvarchar Or coltype = ColumnTypes.nchar) And size <> -1 Then size = CInt(size / 2)
                    Exit For
                End If
            Next
            ' A column with no match, or with an unrecognised type, is left out of the result.
            If coltype = ColumnTypes.none Then
                Trace.WriteLine("Could not find type information for column " & dc.ColumnName)
            Else
                ' DT.PrimaryKey is only populated because the schema was filled above.
                Dim isprimary As Boolean = Array.IndexOf(DT.PrimaryKey, dc) <> -1
                Dim col As New DBInspector.DBEntities.Column(DBInspector.DBEntities.DBProviders.MSSQLServer, dc.ColumnName, coltype, isprimary, size, dc.AutoIncrement, dc.AllowDBNull, has_default, defaultvalue, default_constraint_name)
                col.Precision = precision
                col.Scale = scale
                cols.Add(col)
            End If
        Next
        Return cols
    End Function

    Public Overrides Function db_GetIndexes(ByVal TableName As String) As System.Data.DataTable
        Dim cmd As New System.Data.SqlClient.SqlCommand("sp_helpindex", DBConn)
        cmd.Parameters.Add("@objname", CObj(TableName))
        Dim DT As DataTable

        Try
            DT = GetDT(cmd)
        Catch ex As Exception
            ' Adds a hint showing the server option to enable when the server reports it is
            ' not set up for data access.
            If ex.Message.ToLower.IndexOf("not configured for data access") <> -1 Then
                Throw New Exception(ex.Message & ". You may update your permissions using the following query:" & vbNewLine & vbNewLine & _
                                    "EXEC sp_serveroption '" & ServerName & "', 'Data Access', 'True'")
            Else
                ' The full exception text, including the stack trace, becomes the new message.
                Throw New Exception(ex.ToString)
            End If
        End Try

        Dim retDT As New DataTable
        retDT.Columns.Add("table_name", GetType(String))
        retDT.Columns.Add("index_name", GetType(String))
        retDT.Columns.Add("column_names", GetType(String))
        retDT.Columns.Add("IsClustered", GetType(Boolean))
        retDT.Columns.Add("IsNonClustered", GetType(Boolean))
        retDT.Columns.Add("IsUnique", GetType(Boolean))
        retDT.Columns.Add("IgnoreDuplicateKeys", GetType(Boolean))

        If DT.Rows.Count > 0 Then
            ' Primary key indexes are excluded from this list.
            DT.DefaultView.RowFilter = "not index_description like '%primary key%'"
            For Each drv As DataRowView In DT.DefaultView
                Dim dr As DataRow = retDT.NewRow
                dr("table_name") = TableName
                dr("index_name") = CStr(drv("index_name"))
                dr("column_names") = CStr(drv("index_keys"))
                ' "nonclustered" contains "clustered", so a clustered index is one whose
                ' description mentions clustered but not nonclustered.
                dr("IsClustered") = (CStr(drv("index_description")).ToLower.IndexOf("clustered") <> -1 AndAlso CStr(drv("index_description")).ToLower.IndexOf("nonclustered") = -1)
                dr("IsNonClustered") = CStr(drv("index_description")).ToLower.IndexOf("nonclustered") <> -1
                dr("IsUnique") = CStr(drv("index_description")).ToLower.IndexOf("unique") <> -1
                dr("IgnoreDuplicateKeys") = CStr(drv("index_description")).ToLower.IndexOf("ignore duplicate keys") <> -1
                retDT.Rows.Add(dr)
            Next
        End If
        Return retDT
    End Function

    Public Overrides Function db_GetPrimaryKeys(Optional ByVal TableNameFieldName As String = "table_name", Optional ByVal IndexNameFieldName As String = "index_name", Optional ByVal PrimaryKeyFieldName As String = "primary_key") As System.Data.DataTable
        ' The three field names are caller-supplied aliases and are inserted unquoted.
        Dim SQL As String = "select pk.name as " & IndexNameFieldName & ", "
        SQL &= "tbl.name as " & TableNameFieldName & ", "
        ' Every returned row is a primary key, so this flag is always 1.
        SQL &= "1 as " & PrimaryKeyFieldName & " "
        SQL &= "from sysobjects pk "
        SQL &= " inner join sysobjects tbl on pk.parent_obj=tbl.id "
        SQL &= "where pk.xtype='PK' "
        ' In LIKE, "_" matches any single character.
        SQL &= "and pk.name not like 'pk_dt%' "
        Return GetDT(SQL)
    End Function

    Public Overrides Function db_GetTables() As System.Data.DataTable
        ' The left join keeps tables with no matching user. Their ownername is null.
        Dim SQL As String = "select sysusers.name as ownername, sysobjects.name as tablename "
        SQL &= "from sysobjects "
        SQL &= "left join sysusers on sysobjects.uid=sysusers.uid "
        SQL &= "where xtype='U' "
        SQL &= "and sysobjects.name not like 'dt%' "
        Return GetDT(SQL)
    End Function

    Public Overrides Function db_GetStoredProcedures(Optional ByVal IgnoreSystemObjects As Boolean = True) As System.Data.DataTable
        Return db_GetSysObjects("P", IgnoreSystemObjects)
    End Function

    Public Overrides Function db_GetFunctions() As DataTable
        Return db_GetSysObjects("'FN','TF','IF'")
    End Function

    Public Overrides Function db_GetTriggers() As DataTable
        Return db_GetSysObjects("TR")
    End Function

    ''' <summary>
    ''' xtype is either one code or a quoted, comma-separated list of codes.
    ''' </summary>
    Private Function db_GetSysObjects(ByVal xtype As String, Optional ByVal IgnoreSystemObjects As Boolean = True) As System.Data.DataTable
        ' A single code is wrapped in quotes, so "P" becomes "'P'". A list such as
        ' "'FN','TF','IF'" is left unchanged.
        If Not xtype.StartsWith("'") Then xtype = "'" & xtype
        If Not xtype.EndsWith("'") Then xtype &= "'"
        Dim SQL As String = "select sysobjects.name, convert(varchar(7500),syscomments.text) as text, datalength(syscomments.text) as length "
        SQL &= "from syscomments "
        SQL &= "inner join sysobjects on sysobjects.id = syscomments.id "
        SQL &= "where(sysobjects.xtype in(" & xtype & ")) "
        ' "_" is a LIKE wildcard, so any name of three or more characters starting with "dt"
        ' is excluded.
        If IgnoreSystemObjects Then SQL &= "and sysobjects.name not like 'dt_%' "
        ' Ordering by name and then colid keeps the text chunks of each object together and in
        ' sequence. The merge below depends on this.
        SQL &= "order by name, colid "
        SQL &= "option (robust plan) "

        Dim DT As DataTable = GetDT(SQL)
        Dim i As Integer
        i = 0
        ' An object's text may span several rows. They are joined into the first row: for
        ' example, three chunks of lengths 4000, 4000 and 1200 become one row with length
        ' 9200.
        While i < DT.Rows.Count - 1 'do not process last row (no trailing rows to merge)
            Dim DR1 As DataRow = DT.Rows(i)
            Dim ObjectNameCurrent As String = CType(DR1("name"), String)

            'find trailing rows that match the DISTINCT name
            'as you find trailing rows, merge the values in the data columns
            Dim n As Integer = i + 1
            While n < DT.Rows.Count
                Try
                    ' Keeps the UI responsive during long merges. Any exception from this call
                    ' is ignored.
                    Application.DoEvents()
                Catch
                End Try
                Dim DR2 As DataRow = DT.Rows(n)
                If CType(DR2("name"), String) = ObjectNameCurrent Then 'found a match?
                    'merge the data from row 2 into row 1
                    DR1("text") = CType(DR1("text"), String) & CType(DR2("text"), String)
                    DR1("length") = CType(DR1("length"), Integer) + CType(DR2("length"), Integer)
                    ' n is not advanced after a removal, because the next row has moved into
                    ' position n.
                    DT.Rows.RemoveAt(n)
                Else
                    n += 1
                End If
            End While
            i += 1
        End While
        Return DT
    End Function

    Public Overrides Function db_GetViews() As DataTable
        Return db_GetSysObjects("V")
    End Function

    Private Function db_GetColumnsDT(ByVal TableName As String) As System.Data.DataTable
        Dim SQL As String = ""
        ' HAS_DEFAULT is 1 when the column has a default object bound to it.
        SQL &= "SELECT case when syscolumns.cdefault > 0 then 1 else 0 end as HAS_DEFAULT,"
        SQL &= " dbo.syscomments.text AS DEFAULT_VALUE,"
        SQL &= " syscolumns.id,"
        SQL &= " dbo.syscolumns.colorder AS ID,"
        SQL &= " dbo.syscolumns.name AS COLUMN_NAME,"
        SQL &= " dbo.systypes.name AS DATA_TYPE,"
        SQL &= " dbo.syscolumns.length FLD_LEN,"
        SQL &= " dbo.syscolumns.prec AS PREC,"
        SQL &= " dbo.syscolumns.scale AS SCALE,"
        SQL &= " default_values.name as DEFAULT_CONSTRAINT_NAME"
        SQL &= " FROM dbo.sysobjects"
        ' Single quotes in the table name are doubled so the name stays inside the string
        ' literal.
        SQL &= " INNER JOIN dbo.syscolumns ON (dbo.sysobjects.id=dbo.syscolumns.id AND dbo.sysobjects.xtype='U' AND dbo.sysobjects.name='" & Replace(TableName, "'", "''") & "')"
        ' sysname shares its xtype with nvarchar. Excluding it avoids a second row for each
        ' nvarchar column.
        SQL &= " INNER JOIN dbo.systypes ON (dbo.syscolumns.xtype=dbo.systypes.xtype AND dbo.systypes.name <> 'sysname')"
        SQL &= " LEFT JOIN dbo.syscomments on (dbo.syscolumns.cdefault=dbo.syscomments.id)"
        ' Left joins let columns without a default come through, with null default value and
        ' constraint name.
        SQL &= " LEFT JOIN dbo.sysobjects default_values ON dbo.syscolumns.cdefault=default_values.id and default_values.xtype='D'"
        SQL &= " WHERE ( dbo.sysobjects.xtype='U'  )"
        SQL &= " ORDER BY   dbo.syscolumns.colorder "
        Return GetDT(SQL)
    End Function

    ''' <summary>
    ''' Run the query on the database and returns the DataTable result.
    ''' </summary>
    ''' <param name="Conn">The SqlConnection to use.</param>
    ''' <param name="SQL">The SQL to run.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetDT(ByVal Conn As SqlClient.SqlConnection, ByVal SQL As String) As DataTable
        ' Errors are traced together with the SQL and then swallowed. Callers receive Nothing
        ' on failure.
        Try
            Dim Cmd As New SqlClient.SqlCommand(SQL, Conn)
            Dim DT As New DataTable
            Dim DA As New SqlClient.SqlDataAdapter(Cmd)
            DA.Fill(DT)
            Return DT
        Catch ex As Exception
            Trace.WriteLine(ex.ToString & " (" & SQL & ")")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Run the query on the database and returns the DataTable result.
    ''' </summary>
    ''' <param name="Cmd">The SqlCommand to use to retrieve the results.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetDT(ByVal Cmd As SqlClient.SqlCommand) As DataTable
        ' Any command passed in is run as a stored procedure. Its text must be the procedure
        ' name.
        Cmd.CommandType = CommandType.StoredProcedure
        Dim DT As New DataTable
        Dim DA As New SqlClient.SqlDataAdapter(Cmd)
        DA.Fill(DT)
        Return DT
    End Function

    ''' <summary>
    ''' Returns a DataReader object for the given SQL query.
    ''' </summary>
    ''' <param name="Conn">The SqlConnection to use.</param>
    ''' <param name="SQL">The SQL to use.</param>
    ''' <returns></returns>
    ''' <remarks>This method is deprecated. You should use a SqlCommand object instead.</remarks>
    Public Overloads Shared Function GetDR(ByVal Conn As SqlClient.SqlConnection, ByVal SQL As String) As SqlClient.SqlDataReader
        Dim Cmd As New SqlClient.SqlCommand(SQL, Conn)
        Return Cmd.ExecuteReader
    End Function

    ''' <summary>
    ''' Runs the supplied SQL on the given connection and throws an error on goof.
    ''' </summary>
    ''' <param name="DBConn">The SqlConnection to use.</param>
    ''' <param name="SQL">The SQL to use.</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub RunSQL(ByVal DBConn As SqlClient.SqlConnection, ByVal SQL As String)
        Dim Cmd As SqlClient.SqlCommand
        Try
            Cmd = New SqlClient.SqlCommand(SQL, DBConn)
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception("Could not query database: " & ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs a DBUpdater object and returns the primary key if applicable.
    ''' </summary>
    ''' <param name="DBConn">The SqlConnection to use.</param>
    ''' <param name="DBU">The DBUpdater object.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function RunSQL(ByVal DBConn As SqlClient.SqlConnection, ByVal DBU As DBUpdater) As Integer
        Dim Cmd As SqlClient.SqlCommand
        Try
            Dim SQL As String
            ' An empty WhereClause means an insert; otherwise the update SQL runs.
            If DBU.WhereClause = "" Then
                SQL = DBU.InsertSQL
            Else
                SQL = DBU.UpdateSQL
            End If
            Cmd = New SqlClient.SqlCommand(SQL, DBConn)
            Cmd.ExecuteNonQuery()
            ' The key returned is the inserted row's identity, or for an update the key of the
            ' row the WhereClause selects. When PrimaryKeyName is empty the function returns 0.
            If DBU.PrimaryKeyName <> "" Then
                SQL = If(DBU.WhereClause = "", "select @@identity", "select max(" & DBU.PrimaryKeyName & ") from " & DBU.TableName & " where " & DBU.WhereClause)
                Cmd.Dispose()
                Cmd = New SqlClient.SqlCommand(SQL, DBConn)
                Return CInt(Cmd.ExecuteScalar)
            End If
        Catch ex As Exception
            Throw New Exception("Could not query database: " & ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Runs the supplied SQL and throws an error on goof.
    ''' </summary>
    ''' <param name="SQL">The SQL to use.</param>
    ''' <remarks></remarks>
    Public Overrides Sub RunSQL(ByVal SQL As String)
        Dim Cmd As SqlClient.SqlCommand
        Try
            Cmd = New SqlClient.SqlCommand(SQL, DBConn)
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception("Could not query database: " & ex.Message)
        Finally
            If Not Cmd Is Nothing Then Cmd.Dispose()
        End Try
    End Sub

    Public Overrides Function FormatColumnName(ByVal ColumnName As String) As String
        ' All leading "[" and trailing "]" are stripped before wrapping. For example,
        ' "[[Name]]" and "Name" both become "[Name]".
        ColumnName = ColumnName.TrimStart("["c).TrimEnd("]"c)
        Dim result As String = "[" & ColumnName & "]"
        Return result
    End Function

    Public Overrides Function FormatFieldValue(ByVal FieldValue As String, ByVal FieldType As ColumnTypes) As String
        ' Quotes are doubled for every type, including those returned unquoted below.
        FieldValue = FieldValue.Replace("'", "''")
        Select Case FieldType
            Case ColumnTypes.varchar, ColumnTypes.ntext, ColumnTypes.nvarchar, ColumnTypes.text, ColumnTypes.[char], ColumnTypes.nchar
                Return "'" & FieldValue & "'"
            Case ColumnTypes.smalldatetime, ColumnTypes.datetime
                Dim d As DateTime = CDate(FieldValue)
                ' Nothing here compares as DateTime.MinValue, which is written as NULL.
                If d = Nothing Then
                    Return "NULL"
                Else
                    ' Uses a 24-hour clock whatever the culture, so 14:05 becomes "14:05:00".
                    Dim ud As String = "'" & d.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
                    Return ud.Replace("a.m.", "am").Replace("p.m.", "pm")
                End If
            Case ColumnTypes.bit
                ' "true" and "false" in any case become 1 and 0. Any other text, such as "1",
                ' passes through as NumberOrQuoted gives it.
                If FieldValue.ToLower = "false" Then
                    Return "0"
                ElseIf FieldValue.ToLower = "true" Then
                    Return "1"
                Else
                    Return NumberOrQuoted(FieldValue)
                End If
            ' These types are written without quotes when the value is a number.
            Case ColumnTypes.real, ColumnTypes.[decimal], ColumnTypes.image, ColumnTypes.bigint, ColumnTypes.[int], ColumnTypes.timestamp, ColumnTypes.float, ColumnTypes.sql_variant, ColumnTypes.tinyint, ColumnTypes.uniqueidentifier, ColumnTypes.varbinary, ColumnTypes.binary
                Return NumberOrQuoted(FieldValue)
            Case Else
                Return NumberOrQuoted(FieldValue)
        End Select
    End Function

    ''' <summary>
    ''' An OwnerName adds a bracketed prefix. For example, "dbo" and "Orders" become
    ''' "[dbo].[Orders]".
    ''' </summary>
    Public Overrides Function FormatTableName(ByVal TableName As String, Optional ByVal OwnerName As String = "") As String
        Dim result As String = "[" & TableName.TrimStart("["c).TrimEnd("]"c) & "]"
        If OwnerName <> "" Then
            result = "[" & OwnerName.TrimStart("["c).TrimEnd("]"c) & "]." & result
        End If
        Return result
    End Function

    Public Overrides Function db_GetCreateTableSql(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As String
        Return Nothing
    End Function

End Class
