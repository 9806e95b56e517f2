' Holds one connection profile for an MS Access file, a SQL Server database or a MySQL server,
' with Type recording which group of fields applies. Every field starts as an empty string and
' Type starts as none. Profiles are marked serializable.
Imports System

Namespace DBInspector

<Serializable()> _
Public Class ConnectionSettings
	Public Type As ProfileTypes = ProfileTypes.none

	Public MsAccessFile As String = ""
	Public MsAccessWorkgroup As String = ""
	Public MsAccessPassword As String = ""
	Public MsAccessUsername As String = ""

	Public MsSqlServer As String = ""
	Public MsSqlDatabase As String = ""
	Public MsSqlUsername As String = ""
	Public MsSqlPassword As String = ""

	Public MySqlServer As String = ""
	Public MySqlDatabase As String = ""
	Public MySqlUsername As String = ""
	Public MySqlPassword As String = ""
	Public MySqlPort As String = ""

	''' <summary>
	''' Two profiles are equal only if all thirteen connection strings match exactly; Type is not
	''' compared. CS must not be Nothing, since its fields are read directly.
	''' </summary>
	Public Function Equals(ByVal CS As ConnectionSettings) As Boolean
		If Me.MsAccessFile <> CS.MsAccessFile OrElse _
			Me.MsAccessWorkgroup <> CS.MsAccessWorkgroup OrElse _
			Me.MsAccessPassword <> CS.MsAccessPassword OrElse _
			Me.MsAccessUsername <> CS.MsAccessUsername OrElse _
			Me.MsSqlServer <> CS.MsSqlServer OrElse _
			Me.MsSqlDatabase <> CS.MsSqlDatabase OrElse _
			Me.MsSqlUsername <> CS.MsSqlUsername OrElse _
			Me.MsSqlPassword <> CS.MsSqlPassword OrElse _
			Me.MySqlServer <> CS.MySqlServer OrElse _
			Me.MySqlDatabase <> CS.MySqlDatabase OrElse _
			Me.MySqlUsername <> CS.MySqlUsername OrElse _
			Me.MySqlPassword <> CS.MySqlPassword OrElse _
			Me.MySqlPort <> CS.MySqlPort Then Return False
		Return True
	End Function


	''' <summary>
	''' none is the default value of Type in a new profile.
	''' </summary>
	Public Enum ProfileTypes
		MSAccess = 0
		SqlServer = 1
		MySql = 2
		none = 3
	End Enum
End Class

End Namespace
