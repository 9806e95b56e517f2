Imports System.Data
Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' Derived classes supply the real connection through DBConn; the base only opens, closes and
''' disposes whatever DBConn returns.
''' </summary>
Public MustInherit Class BaseDatabase
    Implements IDisposable
    ''' <summary>
    ''' Filled by the derived DBConn implementations, which in the shown classes create the
    ''' connection on first use and reuse it afterwards.
    ''' </summary>
    Protected _DBConn As IDbConnection
    ''' <summary>
    ''' In the shown derived classes this must be set before the first DBConn call, because the
    ''' connection is built from it once.
    ''' </summary>
    Protected ConnectionString As String

    Public Sub OpenConnection()
        Try
            ' The state check avoids calling Open on a connection that is already open; any
            ' failure is only traced under "error" and not thrown, so callers first notice it when
            ' a command runs.
            If DBConn.State <> ConnectionState.Open Then DBConn.Open()
        Catch ex As Exception
            Trace.WriteLine("The database connection could not be opened: " & ex.Message, "error")
        End Try
    End Sub
    Public Sub CloseConnection()
        Try
            ' Close failures are swallowed so Dispose can still go on to dispose the connection.
            DBConn.Close()
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Calling DBConn here creates a connection in the shown derived classes if none existed
        ' yet, so Dispose always has an object to close and dispose.
        If DBConn.State <> ConnectionState.Closed Then CloseConnection()
        DBConn.Dispose()
    End Sub

    Public MustOverride Sub RunSQL(ByVal SQL As String)
    Public MustOverride Function db_GetCreateTableSql(ByVal TableName As String, ByVal Columns As ArrayList) As String
    Public MustOverride Function GetScalar(ByVal SQL As String) As Object
    Public MustOverride Function DBConn() As IDbConnection
    Public MustOverride Function GetCmd(ByVal SQL As String) As IDbCommand
    Public MustOverride Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As DataTable
    Public MustOverride Function GetDR(ByVal SQL As String) As IDataReader
    ''' <summary>
    ''' The three optional names let a caller choose the names of the returned key columns;
    ''' OleDbDatabase renames its schema columns to them.
    ''' </summary>
    Public MustOverride Function db_GetPrimaryKeys(Optional ByVal TableNameFieldName As String = "table_name", Optional ByVal IndexNameFieldName As String = "index_name", Optional ByVal PrimaryKeyFieldName As String = "primary_key") As DataTable 'Returns a table containing the information about the primary Key
    Public MustOverride Function db_GetTables() As DataTable
    Public MustOverride Function db_GetIndexes(ByVal TableName As String) As DataTable
    Public MustOverride Function db_GetStoredProcedures(Optional ByVal IgnoreSystemObjects As Boolean = True) As DataTable
    Public MustOverride Function db_GetFunctions() As DataTable
    Public MustOverride Function db_GetViews() As DataTable
    Public MustOverride Function db_GetTriggers() As DataTable

    Public MustOverride Function db_GetColumns(ByVal TableName As String, Optional ByVal OwnerName As String = "", Optional ByVal Columns As String = "") As System.Collections.ArrayList
    Public MustOverride Function FormatTableName(ByVal TableName As String, Optional ByVal OwnerName As String = "") As String
    Public MustOverride Function FormatColumnName(ByVal ColumnName As String) As String
    Public MustOverride Function FormatFieldValue(ByVal FieldValue As String, ByVal FieldType As ColumnTypes) As String

    ''' <summary>
    ''' For the types FormatFieldValue writes without quotes: a number, a 0x binary literal, True or
    ''' False is returned as it is, any other text as a quoted string (its quotes already doubled).
    ''' </summary>
    Protected Shared Function NumberOrQuoted(ByVal FieldValue As String) As String
        ' Surrounding whitespace is allowed and kept. For example, "42", "-3.5e2", ".5", "0x1F"
        ' and "TRUE" come back unchanged, while "12abc" becomes '12abc'.
        If System.Text.RegularExpressions.Regex.IsMatch(FieldValue, "^\s*([-+]?([0-9]+\.?[0-9]*|\.[0-9]+)([eE][-+]?[0-9]+)?|0x[0-9a-fA-F]*|true|false)\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return FieldValue
        ' No escaping happens here, so callers must double the apostrophes first, as the
        ' FormatFieldValue overrides do before they call this.
        Return "'" & FieldValue & "'"
    End Function

End Class
