' Implements the BaseDatabase operations over ODBC, running every statement through an OdbcCommand
' bound to the one connection that DBConn creates and caches. GetDT reads results with a data
' reader and copies them into a DataTable built from the reader's schema. db_GetColumns runs its
' query twice: once through GetDT for the DataColumns, and once through a reader for the
' provider's type names. It maps those names onto ColumnTypes to build a sorted list of Column
' objects. The formatting helpers bracket names that contain spaces and quote values for literal
' SQL.
Imports System.Data.Odbc
Imports SydaRa.DB.DBInspector.DBEntities

Public Class ODBCDatabase
    Inherits BaseDatabase

    Public UserName As String
    Public Password As String
    Public DSN As String
    Public Sub New(ByVal ConnString As String)
        MyBase.ConnectionString = ConnString

    End Sub
    Public Sub New(ByVal DSNName As String, ByVal UserName As String, ByVal Password As String)
        ' Builds the connection string as Dsn, Uid and Pwd pairs, so DSNName "Sales" and UserName
        ' "u" give "Dsn=Sales;Uid=u;Pwd=" followed by the password.
        MyBase.ConnectionString = "Dsn=" & DSNName & ";Uid=" & UserName & ";Pwd=" & Password
    End Sub
    Public Overrides Sub RunSQL(ByVal SQL As String)
        Dim DBCommand As New OdbcCommand(SQL, DirectCast(DBConn(), OdbcConnection))
        DBCommand.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' ExecuteScalar yields the first column of the first row, Nothing when the query returns no
    ''' rows and DBNull when that value is null.
    ''' </summary>
    Public Overrides Function GetScalar(ByVal SQL As String) As Object
        Dim DBCommand As OdbcCommand
        DBCommand = New OdbcCommand(SQL, DirectCast(DBConn(), OdbcConnection))
        Return DBCommand.ExecuteScalar
    End Function

    Public Overrides Function GetDR(ByVal SQL As String) As System.Data.IDataReader
        Dim DBCommand As New OdbcCommand(SQL, DirectCast(DBConn(), OdbcConnection))
        ' The reader is returned open on the shared connection, and the caller must close it.
        Dim DR As OdbcDataReader = DBCommand.ExecuteReader
        Return DR
    End Function

    Public Overrides Function GetDT(ByVal SQL As String, Optional ByVal FillSchema As Boolean = False) As System.Data.DataTable
        Dim DBCommand As New OdbcCommand(SQL, DirectCast(DBConn(), OdbcConnection))
        Dim DR As OdbcDataReader = DBCommand.ExecuteReader
        Try
            ' The Finally block disposes the command and closes the reader even when the
            ' conversion throws.
            Dim DT As DataTable = ConvertDataReaderToDataTable(DR)
            Return DT
        Finally
            DBCommand.Dispose()
            DR.Close()
        End Try
    End Function
    Public Overrides Function GetCmd(ByVal SQL As String) As System.Data.IDbCommand
        'Create a command (connection)
        Dim DBCommand As New OdbcCommand(SQL, DirectCast(DBConn(), OdbcConnection))
        Return DBCommand
    End Function
    ''' <summary>
    ''' Column names and types come from the reader's schema table, and values are copied row by row
    ''' by ordinal. An empty result gives a table with its columns and no rows.
    ''' </summary>
    Private Function ConvertDataReaderToDataTable(ByVal reader As IDataReader) As DataTable
        Dim schemaTable As DataTable = reader.GetSchemaTable()
        Dim dt As DataTable
        dt = New DataTable()

        Dim i As Integer = 0
        Do While i < schemaTable.Rows.Count
            Dim schemaRow As DataRow = schemaTable.Rows(i)
            Dim columnName As String = CStr(schemaRow("ColumnName"))
            ' Only name and type are set, so MaxLength keeps the DataColumn default of -1. Two
            ' result columns with the same name make Columns.Add throw.
            Dim [column] As New DataColumn(columnName, DirectCast(schemaRow("DataType"), Type))
            dt.Columns.Add([column])
            i = i + 1
        Loop
        Do While reader.Read()

            Dim newRow As DataRow
            newRow = dt.NewRow()
            Dim i2 As Integer = 0
            Do While i2 < reader.FieldCount
                newRow(i2) = reader.GetValue(i2)

                i2 = i2 + 1
            Loop
            dt.Rows.Add(newRow)
        Loop
        Return dt
    End Function

#Region "ISystemObjects Members"

    Public Overrides Function db_GetFunctions() As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function

    Public Overrides Function db_GetIndexes(ByVal TableName As String) As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function

    Public Overrides Function db_GetPrimaryKeys(Optional ByVal TableNameFieldName As String = "table_name", Optional ByVal IndexNameFieldName As String = "index_name", Optional ByVal PrimaryKeyFieldName As String = "primary_key") As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function

    Public Overrides Function db_GetStoredProcedures(Optional ByVal IgnoreSystemObjects As Boolean = True) As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function

    Public Overrides Function db_GetTables() As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function

    Public Overrides Function db_GetTriggers() As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function

    Public Overrides Function db_GetViews() As System.Data.DataTable
        Throw New Exception("Not implemented")
    End Function
#End Region

#Region "IDBConnection Members"

    ''' <summary>
    ''' Creates the connection once and keeps it in _DBConn, so every command built by this class
    ''' shares it. A failure while constructing it is rethrown with the original message appended.
    ''' </summary>
    Public Overrides Function DBConn() As System.Data.IDbConnection
        If _DBConn Is Nothing Then
            Try
                _DBConn = New OdbcConnection(ConnectionString)
            Catch ex As Exception
                Throw New Exception("Could not connect to database: " & ex.Message)
            End Try
        End If
        Return _DBConn
    End Function
#End Region

    Public Overrides Function FormatColumnName(ByVal ColumnName As String) As String
        'returns [COLUMNNAME]
        If ColumnName.IndexOf(" ") = -1 Then Return ColumnName
        Return "[" & ColumnName.TrimStart("["c).TrimEnd("]"c) & "]"

    End Function

    Public Overrides Function FormatFieldValue(ByVal FieldValue As String, ByVal FieldType As ColumnTypes) As String
        'Replace any apostrophies with two apostrophies
        FieldValue = FieldValue.Replace("'", "''")
        Select Case FieldType
            Case ColumnTypes.char, ColumnTypes.nvarchar, ColumnTypes.text, ColumnTypes.varchar, ColumnTypes.ntext, ColumnTypes.nchar
                Return "'" & FieldValue & "'"
            Case ColumnTypes.datetime, ColumnTypes.smalldatetime
                Return "'" & FieldValue & "'"
            Case Else
                Return NumberOrQuoted(FieldValue)
        End Select
    End Function

    Public Overrides Function FormatTableName(ByVal TableName As String, Optional ByVal OwnerName As String = "") As String
        'returns  [TABLENAME] 
        If TableName.IndexOf(" ") = -1 Then Return TableName
        Return "[" & TableName.TrimStart("["c).TrimEnd("]"c) & "]"
    End Function

    Public Overrides Function db_GetColumns(ByVal TableName As String, Optional ByVal OwnerName As String = "", Optional ByVal Columns As String = "") As System.Collections.ArrayList
        Dim tablename2 As String = FormatTableName(TableName, OwnerName)
        If Columns.Length = 0 Then Columns = "*"
        Dim AL As New ArrayList()
        Dim datatypeHash As New Hashtable
        Dim DT As DataTable
        Dim sql As String
        If Columns = "*" Then
            sql = "select * from " & tablename2
        Else
            ' The first listed column becomes the sort key. Columns "Name, Id" on table T gives
            ' "select top 1 Name, Id from T order by Name".
            Dim colOK As String = Columns.Split(","c)(0).Trim
            sql = "select top 1 " & Columns.ToString & " from " & tablename2 & " order by " & colOK
        End If

        DT = Me.GetDT(sql, True)
        Dim Ordinal As Integer
        Dim columnname As String
        Dim datatype As String

        Dim DR As Data.Odbc.OdbcDataReader = Nothing
        Try
            ' A second read of the same SQL supplies provider type names, keyed by column name for
            ' the loop below.
            DR = DirectCast(Me.GetDR(sql), Data.Odbc.OdbcDataReader)

            For Ordinal = 0 To DR.FieldCount - 1
                datatype = DR.GetDataTypeName(Ordinal)
                columnname = DR.GetName(Ordinal)
                datatypeHash(columnname) = datatype
            Next
        Finally
            If DR IsNot Nothing AndAlso DR.IsClosed = False Then
                DR.Close()
            End If
        End Try
        For Each DC As DataColumn In DT.Columns
            Dim coltypeEnum As ODBCColumnTypes = ODBCColumnTypes.none
            Try
                ' Enum.Parse throws for any type name not in ODBCColumnTypes, including a column
                ' missing from the hash (CStr(Nothing) is ""). Such columns fall back to M, and a
                ' trace line is written.
                coltypeEnum = CType([Enum].Parse(GetType(ODBCColumnTypes), CStr(datatypeHash(DC.ColumnName))), ODBCColumnTypes)
            Catch ex As System.Exception
                System.Diagnostics.Trace.WriteLine("ODBC column type '" & CStr(datatypeHash(DC.ColumnName)) & "' has not been mapped to the ODBCColumnTypes enumeration. Type 'string' will be assumed for column " & DC.ColumnName, "error")
                coltypeEnum = ODBCColumnTypes.M
            End Try
            Dim coltype As ColumnTypes = ColumnTypes.none
            ' The conversion is by underlying number, so each ODBCColumnTypes member maps to the
            ' ColumnTypes member with the same value.
            coltype = CType(coltypeEnum, ColumnTypes)

            'Hack to set string data type to length 255
            Dim DCLen As Integer = DC.MaxLength
            ' Columns built by ConvertDataReaderToDataTable always report -1 here, so every C
            ' column gets length 255 and other types keep -1.
            If DCLen = -1 Then
                Select Case coltypeEnum
                    Case ODBCColumnTypes.C 'varchar
                        DCLen = 255
                End Select
            End If
            ' The flag is true only when the column appears in DT.PrimaryKey.
            Dim primaryKey As Boolean = -1 <> Array.IndexOf(DT.PrimaryKey, DC)
            Dim col As New Column(DBProviders.MSAccess, DC.ColumnName, coltype, primaryKey, DCLen, DC.AutoIncrement, DC.AllowDBNull, False, "", "")
            AL.Add(col)
        Next
        AL.Sort(New Column.ColumnComparer)
        Return AL
    End Function

    Public Overrides Function db_GetCreateTableSql(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As String
        Return Nothing
    End Function


End Class
