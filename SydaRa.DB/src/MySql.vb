' Implements the BaseDatabase data-access operations for a MySQL server reached over ODBC. One
' connection, created on first use from ConnectionString, is shared by every command; GetDT,
' GetDS, GetDR, GetScalar and both RunSQL overloads wrap SQL text in an OdbcCommand on that
' connection. ConnectionString must be final before the first DBConn call, because the cached
' connection keeps the string it was built with. db_GetTables reads information_schema, while the
' other schema methods return empty tables with fixed column layouts. The Format helpers quote
' identifiers with backticks and escape literal values so callers can assemble SQL text.
Imports System.Data.Odbc
Imports SydaRa.DB.DBInspector

Public Class MySql
	Inherits SydaRa.DB.BaseDatabase

       Private Server, DatabaseName, Port, UserName, Password As String

       Sub New()

       End Sub

       ''' <summary>
       ''' The arguments are joined into the connection string as given. The PORT key is written
       ''' only for a non-empty Port, so Server "db1" with Port "" gives "SERVER=db1;DATABASE=...".
       ''' The parameterless constructor leaves ConnectionString to be set before first use.
       ''' </summary>
       Sub New(ByVal Server As String, ByVal DatabaseName As String, ByVal Port As String, ByVal UserName As String, ByVal Password As String)
           ConnectionString = "DRIVER={MySQL ODBC 3.51 Driver};SERVER=" & Server & ";"
           If Port <> "" Then
               ConnectionString &= "PORT=" & Port & ";"
           End If
           ConnectionString &= "DATABASE=" & DatabaseName & ";USER=" & UserName & ";PASSWORD=" & Password & ";OPTION=3;"
       End Sub


       ''' <summary>
       ''' The OdbcConnection constructor only creates the object and does not open it. Adapter Fill
       ''' opens and closes a closed connection itself, but ExecuteReader, ExecuteScalar and
       ''' ExecuteNonQuery need it already open.
       ''' </summary>
       Public Overrides Function DBConn() As IDbConnection
           If _DBConn Is Nothing Then
               Try
                   _DBConn = New OdbcConnection(ConnectionString)
               Catch ex As Exception
                   ' Only the inner error's message text is carried into the new exception.
                   Throw New Exception("Could not connect to database: " & ex.Message)
               End Try
           End If
           Return _DBConn
       End Function


       ''' <summary>
       ''' Returns the name/text/length column layout with no rows, so callers always receive the
       ''' same shape.
       ''' </summary>
       Public Overrides Function db_GetStoredProcedures(Optional ByVal IgnoreSystemObjects As Boolean = True) As DataTable
           Dim DT As New DataTable
           DT.Columns.Add("name", GetType(String))
           DT.Columns.Add("text", GetType(String))
           DT.Columns.Add("length", GetType(Long))


           Return DT
       End Function

       Public Overrides Function db_GetFunctions() As DataTable
           Dim DT As New DataTable
           DT.Columns.Add("name", GetType(String))
           DT.Columns.Add("text", GetType(String))
           DT.Columns.Add("length", GetType(Long))


           Return DT
       End Function

       Public Overrides Function db_GetTriggers() As DataTable
           Dim DT As New DataTable
           DT.Columns.Add("name", GetType(String))
           DT.Columns.Add("text", GetType(String))
           DT.Columns.Add("length", GetType(Long))


           Return DT
       End Function

       Public Overrides Function db_GetViews() As DataTable
           Dim DT As New DataTable
           DT.Columns.Add("name", GetType(String))
           DT.Columns.Add("view_definition", GetType(String))
           DT.Columns.Add("length", GetType(Long))

           Dim DR As DataRow
           For Each DR In DT.Rows
               DR("text") = "create view [" & CStr(DR("name")) & "] as " & CStr(DR("text"))
               DR("length") = CStr(DR("text")).Length
           Next


           Return DT
       End Function

       ''' <summary>
       ''' With FillSchema set, the source's column types, keys and constraints are applied to DT
       ''' before Fill loads the rows.
       ''' </summary>
       Public Overrides Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As DataTable
           Dim cmd As New OdbcCommand(SQL, DBConn)
           Dim DA As OdbcDataAdapter
           Dim DT As New DataTable
           DA = New OdbcDataAdapter(cmd)
           If FillSchema Then
               DA.FillSchema(DT, SchemaType.Source)
           End If
           DA.Fill(DT)
           Return DT
       End Function


       ''' <summary>
       ''' The column names come from the parameters, so callers can match their own naming, for
       ''' example table_name, index_name and primary_key by default.
       ''' </summary>
       Public Overrides Function db_GetPrimaryKeys(Optional ByVal TableNameFieldName As String = "table_name", Optional ByVal IndexNameFieldName As String = "index_name", Optional ByVal PrimaryKeyFieldName As String = "primary_key") As System.Data.DataTable
           Dim DT As New DataTable
           DT.Columns.Add(TableNameFieldName, GetType(String))
           DT.Columns.Add(IndexNameFieldName, GetType(String))
           DT.Columns.Add(PrimaryKeyFieldName, GetType(String))

           Return DT
       End Function


       Public Overrides Function db_GetIndexes(ByVal Tablename As String) As System.Data.DataTable
           Dim DT As New DataTable
           DT.Columns.Add("table_name", GetType(String))
           DT.Columns.Add("index_name", GetType(String))
           DT.Columns.Add("column_names", GetType(String))
           DT.Columns.Add("IsClustered", GetType(Boolean))
           DT.Columns.Add("IsNonClustered", GetType(Boolean))
           DT.Columns.Add("IsUnique", GetType(Boolean))
           DT.Columns.Add("IgnoreDuplicateKeys", GetType(Boolean))

           Return DT
       End Function

       ''' <summary>
       ''' ownername is always an empty string, and FormatTableName writes no owner part for an
       ''' empty owner. database() restricts the query to the connection's current database, and
       ''' 'BASE TABLE' leaves out views.
       ''' </summary>
       Public Overrides Function db_GetTables() As System.Data.DataTable
           Dim SQL As String

           SQL = "select '' as ownername, table_name as tablename from information_schema.tables where table_schema = database() and table_type = 'BASE TABLE' order by table_name"
           Return GetDT(SQL)
       End Function

       ''' <summary>
       ''' Each result set the SQL returns becomes its own table in the DataSet.
       ''' </summary>
       Overloads Function GetDS(ByVal SQL As String) As DataSet
           Dim cmd As New OdbcCommand(SQL, DBConn)
           Dim DA As OdbcDataAdapter
           Dim DS As New DataSet
           DA = New OdbcDataAdapter(cmd)
           DA.Fill(DS)
           Return DS
       End Function

       ''' <summary>
       ''' The command is returned unexecuted and bound to the shared connection, so the caller runs
       ''' it and disposes of it.
       ''' </summary>
       Overloads Overrides Function GetCmd(ByVal SQL As String) As IDbCommand
           Dim cmd As New OdbcCommand(SQL, DBConn)
           Return cmd
       End Function

       ''' <summary>
       ''' The reader keeps the shared connection busy until it is closed, so no other command
       ''' should use the connection before that.
       ''' </summary>
       Overloads Overrides Function GetDR(ByVal SQL As String) As IDataReader
           Dim cmd As New OdbcCommand(SQL, DBConn)
           Return cmd.ExecuteReader
       End Function

       Overloads Overrides Function GetScalar(ByVal SQL As String) As Object
           Dim cmd As New OdbcCommand(SQL, DBConn)
           Return cmd.ExecuteScalar
       End Function

       Overloads Overrides Sub RunSQL(ByVal SQL As String)
           Dim cmd As OdbcCommand
           Try
               cmd = New OdbcCommand(SQL, DBConn)
               cmd.ExecuteNonQuery()
           Catch ex As Exception
               Throw New Exception("Could not query database: " & ex.Message)
           Finally
               If Not cmd Is Nothing Then cmd.Dispose()
           End Try
       End Sub

       ''' <summary>
       ''' An empty WhereClause selects an insert; any other value selects an update with that
       ''' clause.
       ''' </summary>
       Overloads Function RunSQL(ByVal DBU As DBUpdater) As Integer
           Dim cmd As OdbcCommand
           Dim ID As Integer
           Try
               Dim SQL As String
               If DBU.WhereClause = "" Then
                   SQL = DBU.InsertSQL()
               Else
                   SQL = DBU.UpdateSQL()
               End If
               cmd = New OdbcCommand(SQL, DBConn)
               cmd.ExecuteNonQuery()
               ' The returned ID is the inserted row's LAST_INSERT_ID(), or for an update the key of
               ' the row the WhereClause selects. With no PrimaryKeyName, 0 is returned.
               If DBU.PrimaryKeyName <> "" Then
                   ' LAST_INSERT_ID() is tracked per connection, so it must run on the same shared
                   ' connection as the insert. For example, TableName orders, PrimaryKeyName id
                   ' and WhereClause status=1 give "select max(id) from orders where status=1",
                   ' and when several rows match, the largest key is returned.
                   SQL = If(DBU.WhereClause = "", "select last_insert_id()", "select max(" & DBU.PrimaryKeyName & ") from " & DBU.TableName & " where " & DBU.WhereClause)
                   ' The first command is disposed before the variable is reused, so the Finally
                   ' block only has to release the last one.
                   cmd.Dispose()
                   cmd = New OdbcCommand(SQL, DBConn)
                   ' If no row matches, max returns NULL, the CInt conversion of DBNull fails, and
                   ' the error surfaces as the wrapped exception below.
                   ID = CInt(cmd.ExecuteScalar)
               End If
           Catch ex As Exception
               Throw New Exception("Could not query database: " & ex.Message)
           Finally
               If Not cmd Is Nothing Then cmd.Dispose()
           End Try
           Return ID
       End Function

       Overrides Function FormatColumnName(ByVal ColumnName As String) As String
           ' Surrounding brackets are trimmed first so a name that is already bracketed is not
           ' wrapped twice. For example, [Name] becomes `Name`.
           ColumnName = ColumnName.TrimStart("["c).TrimEnd("]"c)
           FormatColumnName = "`" & ColumnName & "`"
       End Function

       Overrides Function FormatFieldValue(ByVal FieldValue As String, ByVal FieldType As SydaRa.DB.DBInspector.DBEntities.ColumnTypes) As String
           ' MySQL reads a backslash in a quoted literal as an escape character, so backslashes
           ' are doubled as well as single quotes. For example, O'Brien\x becomes O''Brien\\x. The
           ' escaping also applies to values that later go unquoted.
           FieldValue = FieldValue.Replace("\", "\\").Replace("'", "''")
           Select Case FieldType
               ' Text types are always quoted, even when the value looks numeric, so "42" becomes
               ' '42'.
               Case DBEntities.ColumnTypes.varchar, DBEntities.ColumnTypes.ntext, DBEntities.ColumnTypes.nvarchar, DBEntities.ColumnTypes.text, DBEntities.ColumnTypes.char, DBEntities.ColumnTypes.nchar
                   Return "'" & FieldValue & "'"
               Case DBEntities.ColumnTypes.smalldatetime, DBEntities.ColumnTypes.datetime
                   Return "'" & FieldValue & "'"
               ' Numeric, binary and other types are returned without quotes when the value is a
               ' number, a 0x literal, True or False; any other text is quoted.
               Case DBEntities.ColumnTypes.real, DBEntities.ColumnTypes.decimal, DBEntities.ColumnTypes.image, DBEntities.ColumnTypes.bigint, DBEntities.ColumnTypes.bit, DBEntities.ColumnTypes.int, DBEntities.ColumnTypes.smallint, DBEntities.ColumnTypes.timestamp, DBEntities.ColumnTypes.float, DBEntities.ColumnTypes.sql_variant, DBEntities.ColumnTypes.tinyint, DBEntities.ColumnTypes.uniqueidentifier, DBEntities.ColumnTypes.varbinary, DBEntities.ColumnTypes.binary
                   Return NumberOrQuoted(FieldValue)
               ' Any column type not listed above takes the same number-or-quoted path as the
               ' numeric and binary types.
               Case Else
                   Return NumberOrQuoted(FieldValue)
           End Select
       End Function

       ''' <summary>
       ''' Brackets are trimmed from both names as in FormatColumnName, so [dbo] and [t] give the
       ''' same result as dbo and t.
       ''' </summary>
       Overrides Function FormatTableName(ByVal TableName As String, Optional ByVal OwnerName As String = "") As String
           ' The owner is placed before the table only when one is given. For example, "dbo" and
           ' "t" give `dbo`.`t`.
           FormatTableName = "`" & TableName.TrimStart("["c).TrimEnd("]"c) & "`"
           If OwnerName <> "" Then
               FormatTableName = "`" & OwnerName.TrimStart("["c).TrimEnd("]"c) & "`." & FormatTableName
           End If
       End Function

       Overrides Function db_GetColumns(ByVal TableName As String, Optional ByVal OwnerName As String = "", Optional ByVal Columns As String = "") As System.Collections.ArrayList
           Dim fTableName As String
           fTableName = FormatTableName(TableName, OwnerName)

           Return New ArrayList

       End Function

       Overrides Function db_GetCreateTableSql(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As String

       End Function


   End Class
