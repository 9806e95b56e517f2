Imports System.Data.OleDb
Imports System.Data
<Obsolete("Use a BaseDatabase instead")> _
Public Class Database

#Region "Properties"

    ''' <summary>
    ''' One connection shared by every caller of the shared members below. It stays Nothing until
    ''' DBConn is first read.
    ''' </summary>
    Shared _DBConn As OleDbConnection = Nothing
    Shared _DatabasePath As String = ""
    ''' <summary>
    ''' The getter throws while the path is empty. Because of that, ConnectionString, GetConnection
    ''' and the first read of DBConn all fail until a path is assigned.
    ''' </summary>
    Public Shared Property DatabasePath() As String
        Get
            If _DatabasePath = "" Then
                Throw New Exception("The database path has not been set")
            Else
                Return _DatabasePath
            End If
        End Get
        Set(ByVal Value As String)
            _DatabasePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Each call creates and opens a separate connection, which the caller must close. It does not
    ''' touch the shared _DBConn.
    ''' </summary>
    Public Shared Function GetConnection() As OleDbConnection
        Dim Conn As New OleDbConnection(ConnectionString)
        Conn.Open()
        Return Conn
    End Function

    Private Shared ReadOnly Property ConnectionString() As String
        Get
            Return "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                        "Data Source=" & DatabasePath
        End Get
    End Property

    ''' <summary>
    ''' A singleton database. It will be auto generated and auto opened if the connection is not
    ''' already open. A call to open the DBConnection will be a safe one.
    ''' </summary>
    ''' <value>the oledb connection object used to access the database</value>
    ''' <returns>the oledb connection object used to access the database</returns>
    Public Shared Property DBConn() As OleDbConnection
        Get

            ' The connection is created on first access but not opened. OpenConnection opens it.
            If _DBConn Is Nothing Then
                Try
                    _DBConn = New OleDbConnection(ConnectionString)
                Catch ex As Exception
                    Throw New Exception("Could not connect to database: " & ex.Message)
                End Try
            End If
            Return _DBConn
        End Get
        Set(ByVal Value As OleDbConnection)
            _DBConn = Value
        End Set
    End Property

    ''' <summary>
    ''' Any failure to open is swallowed, so a bad path or missing provider shows up only when a
    ''' command later runs on the connection.
    ''' </summary>
    Public Shared Sub OpenConnection()
        Try
            If DBConn.State <> ConnectionState.Open Then
                DBConn.Open()
            End If
        Catch
            ' Do nothing - still working
        End Try
    End Sub

    Public Shared Sub CloseConnection()
        Try
            DBConn.Close()
        Catch ex As Exception
            ' Do nothing - still working
        End Try
    End Sub

#End Region

#Region "Database Methods"

    ''' <summary>
    ''' OleDbDataAdapter.Fill opens a closed connection and closes it again afterwards, so Conn may
    ''' be passed in either state.
    ''' </summary>
    Public Shared Function GetDT(ByVal Conn As OleDbConnection, ByVal SQL As String) As DataTable
        Try
            Dim Command As New OleDbCommand(SQL, Conn)
            Dim Table As New DataTable
            Dim DA As New OleDbDataAdapter(Command)
            DA.Fill(Table)
            Return Table
        Catch ex As Exception
            Trace.WriteLine(ex.ToString & " (" & SQL & ")")
            Throw New Exception("Could not query database: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The connection must already be open. The returned reader keeps it busy until the caller
    ''' closes the reader.
    ''' </summary>
    Public Shared Function GetDR(ByVal Conn As OleDbConnection, ByVal SQL As String) As OleDbDataReader
        Dim Command As New OleDbCommand(SQL, Conn)
        Return Command.ExecuteReader()
    End Function

    ''' <summary>
    ''' The result is converted to Integer. When the query returns no rows, ExecuteScalar gives
    ''' Nothing, which converts to 0.
    ''' </summary>
    Public Shared Function GetScalar(ByVal Conn As OleDbConnection, ByVal SQL As String) As Integer
        Dim Command As New OleDbCommand(SQL, Conn)
        Return Command.ExecuteScalar
    End Function

    Public Shared Sub RunSQL(ByVal DBConn As OleDbConnection, ByVal SQL As String)
        Dim Command As OleDbCommand
        Try
            Command = New OleDbCommand(SQL, DBConn)
            Command.ExecuteNonQuery()
        Catch e As Exception
            Throw New Exception("Could not query database: " & e.Message)
        Finally
            If Not Command Is Nothing Then Command.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' An empty WhereClause means an INSERT, otherwise an UPDATE. The function returns a key only
    ''' when PrimaryKeyName is set, and otherwise it returns 0.
    ''' </summary>
    Public Shared Function RunSQL(ByVal DBConn As OleDbConnection, ByVal DBU As DBUpdater) As Integer
        Dim Command As OleDbCommand
        Try
            Dim strSql As String
            If DBU.WhereClause = "" Then
                strSql = DBU.InsertSQL()
            Else
                strSql = DBU.UpdateSQL()
            End If

            Command = New OleDbCommand(strSql, DBConn)
            Command.ExecuteNonQuery()

            If Not DBU.PrimaryKeyName = "" Then
                ' After an insert it reads the connection's last identity value. After an update
                ' it takes the largest key among the matched rows. For example, with TableName
                ' Emp, PrimaryKeyName EmpID and WhereClause DeptID=3, the query is "select
                ' max(EmpID) from Emp where DeptID=3".
                strSql = If(DBU.WhereClause = "", "select @@identity", "select max(" & DBU.PrimaryKeyName & ") from " & DBU.TableName & " where " & DBU.WhereClause)
                Command.Dispose()
                Command = New OleDbCommand(strSql, DBConn)
                RunSQL = Command.ExecuteScalar()
            End If

        Catch e As Exception
            Throw New Exception("Could not query database: " & e.Message)
        Finally
            ' Disposes whichever command object is current, whether the code finished or failed
            ' partway.
            If Not Command Is Nothing Then Command.Dispose()
        End Try
    End Function

#End Region

End Class
