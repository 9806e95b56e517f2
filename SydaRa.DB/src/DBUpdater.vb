Imports System.Diagnostics.StackTrace
Imports System.Data.SqlClient

''' <summary>
''' The following code is used to load a Sql Server database. The methods are named just as with any data class, such as: Update_Employee(int EmployeeID, String FirstName, String LastName, int ManagerID)
''' Then, depending on whether you have a new record, or an updated record, the first parameter (int EmployeeID) is used. This DBUpdater class then builds the sql
''' based on the parameter names and values, so it creates the sql necessary to both perform a UPDATE of the record where EmployeeID = [EmployeeID], as well as 
''' perform an INSERT on EmployeeID as well, returning the EmployeeID is a new one is inserted.
''' It isn't perfect though. If you perform an update where one record has a String value, and the next has a String value, but both are stored as dynamic object 
''' parameters as [Object myObject], then the DBUpdater cannot tell what type of value was used. It has to assume.
''' WARNING - It isn't perfect, but it sure beats having to code SQL yourself!
''' </summary>
Public Class DBUpdater
#Region "Properties"
    Dim Fields As New Hashtable
    Public TableName As String = ""
    Public WhereClause As String = ""
    Public PrimaryKeyName As String = ""
    Public DateWrapperChar As String = "#"
    Public ShowBooleanValuesAsBitValues As Boolean = False
    Public WrapFieldsInBrackets As Boolean = False
#End Region

    ''' <summary>
    ''' Creates a new instance of the DBUpdater class
    ''' </summary>
    ''' <param name="TableName">The name of the Database table on which to perform an update.</param>
    ''' <param name="PrimaryKeyName">The name of the Primary Key field in your table, which is autoincrementing.</param>
    ''' <param name="DateWrapperChar">The character which is used to wrap date values when embedding in the Sql. Really only used by ms Access.</param>
    ''' <param name="ShowBooleanValuesAsBitValues">When true, boolean values are saved as 1 or 0 values. When false, they are saved as True and False.</param>
    Public Sub New(ByVal TableName As String, Optional ByVal PrimaryKeyName As String = "", Optional ByVal DateWrapperChar As String = "#", Optional ByVal ShowBooleanValuesAsBitValues As Boolean = False)
        Me.TableName = TableName
        Me.PrimaryKeyName = PrimaryKeyName
        Me.DateWrapperChar = DateWrapperChar
        Me.ShowBooleanValuesAsBitValues = ShowBooleanValuesAsBitValues
    End Sub

    ''' <summary>
    ''' This code is designed to be pasted straight into the SqlDB_Update method! Simply call this from within any Update method based on returned parameter values,
    ''' and Reflection will load the parameter values into a DBUpdater class, and then return either the new RecordID, or call ExecuteNonQuery.
    ''' </summary>
    ''' <param name="Params">The parameters which are passed to the Update method above</param>
    ''' <param name="ShowBooleanValuesAsBitValues">If true, then boolean values are saved as 1 or 0. If False, then they are saved as "True" or "False"
    ''' </param>
    Public Shared Function ReflectSQLClient(ByVal Params() As Object, Optional ByVal ShowBooleanValuesAsBitValues As Boolean = False) As Integer
        Dim frame As New StackTrace
        Dim Conn As SqlConnection = Params(0)
        Dim RecordID As Integer = Params(1)

        Dim TableName As String = frame.GetFrame(1).GetMethod().Name.Replace("Update", "")
        Dim DBU As New DBUpdater(TableName, "", "'", ShowBooleanValuesAsBitValues)

        'Build up the query using Reflection
        For i As Integer = 2 To frame.GetFrame(1).GetMethod().GetParameters().Length - 1
            ' A parameter passed as Nothing is added as an empty string.
            Dim theType As String = If(Params(i) Is Nothing, GetType(String), Params(i).GetType()).ToString

            Select Case theType
                Case GetType(String).ToString
                    DBU.AddField(frame.GetFrame(1).GetMethod().GetParameters()(i).Name, CType(Params(i), String))

                Case GetType(Double).ToString, GetType(Integer).ToString
                    DBU.AddField(frame.GetFrame(1).GetMethod().GetParameters()(i).Name, CType(Params(i), Double))

                Case GetType(Boolean).ToString
                    DBU.AddField(frame.GetFrame(1).GetMethod().GetParameters()(i).Name, CType(Params(i), Boolean))

                Case GetType(DateTime).ToString
                    DBU.AddField(frame.GetFrame(1).GetMethod().GetParameters()(i).Name, CType(Params(i), DateTime))

            End Select
        Next

        'determine whether to create an Update or Insert statement, and return the RecordID
        Dim strSql As String
        If RecordID > 0 Then
            DBU.WhereClause = frame.GetFrame(1).GetMethod().GetParameters()(1).Name & "=" & RecordID
            strSql = DBU.UpdateSQL
        Else
            strSql = DBU.InsertSQL
        End If

        Dim SqlCmd As New SqlCommand(strSql, Conn)
        Try
            SqlCmd.ExecuteNonQuery()

        Catch ex As Exception
            Throw New Exception("SQL failed (" & strSql & "): " & ex.Message)
        End Try

        If RecordID > 0 Then
            Return RecordID
        Else
            strSql = "select @@identity"
            SqlCmd = New SqlCommand(strSql, Conn)
            Return CType(SqlCmd.ExecuteScalar(), Integer)
        End If

    End Function

    ''' <summary>
    ''' Adds a text value to the Sql update statement being generated.
    ''' </summary>
    ''' <param name="Name">The name of the database field</param>
    ''' <param name="Val">The file value (will be Sql-safed by replacing single-quote values with double single-quotes.</param>
    Public Sub AddField(ByVal Name As String, ByVal Val As String)
        If Val Is Nothing Then Val = ""
        Dim strVal As String = Val.Replace(Microsoft.VisualBasic.Chr(0), "")
        strVal = "'" & strVal.Replace("'", "''") & "'"
        Fields.Item(Name) = strVal
    End Sub

    ''' <summary>
    ''' Adds a Date value to the update sql using the currently configured DataWrapperChar property.
    ''' </summary>
    ''' <param name="Name">The Database field name in which to place the date value.</param>
    ''' <param name="Val">The date value to save.</param>
    Public Sub AddField(ByVal Name As String, ByVal Val As DateTime)
        If Val = Nothing Then
            Fields.Item(Name) = "NULL"
        Else
            Fields.Item(Name) = DateWrapperChar & Val.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & DateWrapperChar
        End If
    End Sub

    ''' <summary>
    ''' Adds a boolean value to the Update sql according to the currently configures ShowBooleanValuesAsBitValues property.
    ''' </summary>
    ''' <param name="Name">The database field name in which to save the boolen value</param>
    ''' <param name="Val">The boolean value to save.</param>
    Public Sub AddField(ByVal Name As String, ByVal Val As Boolean)
        If Val = False OrElse Val = False Then
            If ShowBooleanValuesAsBitValues = True Then
                Fields.Item(Name) = "0"
            Else
                Fields.Item(Name) = "False"
            End If
        Else
            If ShowBooleanValuesAsBitValues Then
                Fields.Item(Name) = "1"
            Else
                Fields.Item(Name) = "True"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a numeric value to the Update Sql
    ''' </summary>
    ''' <param name="Name">The database field name to which to save this value.</param>
    ''' <param name="Val">The value of this number to save.</param>
    Public Sub AddField(ByVal Name As String, ByVal Val As Double)
        If Val = 0 Then
            Fields.Item(Name) = "NULL"
        Else
            Fields.Item(Name) = Val.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub


    ''' <summary>
    ''' Returns the SQL UPDATE statement to save the currently configured fields
    ''' </summary>
    ''' <returns>A string of the sql which can be used to update a database.</returns>
    Public Function UpdateSQL() As String
        Dim strAdd As String
        Dim strSql As String
        For Each strAdd In Fields.Keys
            If strSql <> "" Then strSql &= ", "
            Dim s As String = strAdd.ToString
            If WrapFieldsInBrackets = True Then
                If s.StartsWith("[") = False Then s = "[" & s
                If s.EndsWith("]") = False Then s = s & "]"
            End If
            strSql &= s & "=" & Fields.Item(strAdd)
        Next
        strSql = "UPDATE " & TableName & " SET " & strSql & " WHERE " & WhereClause
        Return strSql
    End Function

    ''' <summary>
    ''' Returns the SQL INSERT statement to save the currently configured fields.
    ''' </summary>
    ''' <returns>A string of the sql Insert command to save the currently configured fields</returns>
    Public Function InsertSQL() As String
        Dim strSql1, strSql2 As String
        Dim strAdd As String
        For Each strAdd In Fields.Keys
            Dim s As String = strAdd.ToString
            If WrapFieldsInBrackets = True Then
                If s.StartsWith("[") = False Then s = "[" & s
                If s.EndsWith("]") = False Then s = s & "]"
            End If
            If strSql1 <> "" Then strSql1 &= ", "
            If strSql2 <> "" Then strSql2 &= ", "
            strSql1 &= s
            strSql2 &= Fields.Item(strAdd)
        Next
        Dim strSql As String = "INSERT INTO " & TableName & "(" & strSql1 & ") VALUES (" & strSql2 & ")"
        Return strSql
    End Function

End Class
