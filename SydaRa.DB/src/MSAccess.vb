''' <summary>
''' Builds Jet OLE DB connection strings for an Access database file and stores them in the
''' inherited ConnectionString; the parameterless constructor leaves it unset.
''' </summary>
Public Class MSAccess
	Inherits OleDbDatabase

	Public Sub New()
		' Nothing
	End Sub

	Public Sub New(ByVal DatabasePath As String)
		Me.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DatabasePath & ";User Id=admin;Password=;"
	End Sub

	Public Sub New(ByVal DatabasePath As String, ByVal WorkGroupPath As String, ByVal UserID As String, ByVal Password As String)
		Me.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DatabasePath & ";"
		' Each optional part is appended only when non-empty (VB treats Nothing as ""), so with
		' all three empty the string holds just the provider and data source.
		If WorkGroupPath <> "" Then
			Me.ConnectionString &= "Jet OLEDB:System Database=" & WorkGroupPath & ";"
		End If
		If UserID <> "" Then
			Me.ConnectionString &= "User Id=" & UserID & ";"
		End If
		If Password <> "" Then
			Me.ConnectionString &= "Jet OLEDB:Database Password=" & Password & ";"
		End If
	End Sub
End Class
