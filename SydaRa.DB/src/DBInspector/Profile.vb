Imports System.Collections.Generic
Namespace DBInspector
''' <summary>
''' Holds one saved comparison setup. It has a source and a destination connection, the table
''' mappings and the rule list. The sort key comes from WhenLastAccessed or Name through
''' ProfileComparer.
''' </summary>
<Serializable()> Public Class Profile
    Public IsCurrent As Boolean = False
    Public IsSaved As Boolean = False
    Public Source As ConnectionSettings = New ConnectionSettings
    Public Destination As ConnectionSettings = New ConnectionSettings
    Public Name As String = ""
    ''' <summary>
    ''' Defaults to the time the object is built. LoadFromCommandLine and the two-argument
    ''' constructor overwrite it, and the bydate comparer sorts on it.
    ''' </summary>
    Public WhenLastAccessed As DateTime = DateTime.Now
    ''' <summary>
    ''' Starts as none. LoadFromCommandLine returns a profile only when this is MSAccess or
    ''' SqlServer, because every other value ends in an exception.
    ''' </summary>
    Public Type As ConnectionSettings.ProfileTypes = ConnectionSettings.ProfileTypes.none
    ''' <summary>
    ''' Each XmlElement attribute maps one rule class to an element, so the XML serializer can write
    ''' and read the mixed objects in this untyped ArrayList.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(GetType(Global.SydaRa.DB.DBInspector.Rules.Ignore)), _
     System.Xml.Serialization.XmlElement(GetType(Global.SydaRa.DB.DBInspector.Rules.IgnoreWhiteSpace)), _
     System.Xml.Serialization.XmlElement(GetType(Global.SydaRa.DB.DBInspector.Rules.ReplaceText)), _
     System.Xml.Serialization.XmlElement(GetType(Global.SydaRa.DB.DBInspector.Rules.BaseRule))> _
    Public Rules As New ArrayList
    ''' <summary>
    ''' Tells the XML serializer that the items in this untyped list are MappedTable objects.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(GetType(Profile.MappedTable))> _
    Public MappingTables As New ArrayList

    ''' <summary>
    ''' Provides a way to sort a Profile object based on the Name of the profile, or date by which it was most recently used.
    ''' </summary>
    Class ProfileComparer : Implements System.Collections.IComparer
        ''' <summary>
        ''' The following enumeration is used to pass the comparison strategy to the profile collection.
        ''' </summary>
        Public Enum ProfileComparerTypes
            bydate
            byname
        End Enum

        ''' <summary>
        ''' byname is the default, but the only constructor sets this field, so callers always pick
        ''' a strategy.
        ''' </summary>
        Public Type As ProfileComparerTypes = ProfileComparerTypes.byname
        Public Sub New(ByVal Type As ProfileComparerTypes)
            Me.Type = Type
        End Sub
        ''' <summary>
        ''' Both arguments are cast to Profile, so any other object throws an InvalidCastException.
        ''' bydate sorts oldest first. byname uses String.Compare, which is case-sensitive and
        ''' culture-aware. If Type holds a value outside the two cases, nothing matches and the
        ''' function returns 0, so every pair counts as equal.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Select Case Type
                Case ProfileComparerTypes.bydate
                    Return DateTime.Compare(CType(x, Profile).WhenLastAccessed, CType(y, Profile).WhenLastAccessed)

                Case ProfileComparerTypes.byname
                    Return String.Compare(CType(x, Profile).Name, CType(y, Profile).Name)

            End Select
        End Function

    End Class

    ''' <summary>
    ''' A public parameterless constructor is what the XML serializer needs to rebuild a Profile.
    ''' All fields keep their initializer defaults.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal Name As String, ByVal WhenLastAccessed As DateTime)
        Me.Name = Name
        Me.WhenLastAccessed = WhenLastAccessed
    End Sub

#Region "Rules and Mapping tables"
    ''' <summary>
    ''' When syncing files, we often want to specify a given table as having a different target name. We can do that with the mapping table
    ''' </summary>
    <Serializable()> Public Class MappedTable
        Public Name As String = ""  'The target table's name
        Public Owner As String = ""
    End Class
#End Region

#Region "Static Methods"
    ''' <summary>
    ''' Builds a profile purely from command-line tokens. It traces the tokens, resolves the type,
    ''' then reads the flags for that type. The two Boolean arguments let a caller demand only the
    ''' source side, only the destination side, or both. On any invalid input it throws instead of
    ''' returning a partial profile.
    ''' </summary>
    Shared Function LoadFromCommandLine(ByVal Cmd As String(), ByVal SourceRequired As Boolean, ByVal DestinationRequired As Boolean) As Profile
        Dim strCmd As New Global.SydaRa.Text.StringBuilder(" ", 100, True)
        ' The value after a password flag is traced as asterisks.
        Dim bHide As Boolean = False
        For Each Item As String In Cmd
            strCmd.Append(If(bHide, "*****", Item))
            ' The flag is computed from the current token but applied to the next one. For
            ' example, the tokens -sourcepassword and secret are traced as "-sourcepassword
            ' *****". The check is case-insensitive and matches any token ending in "password".
            bHide = Item.ToLower.EndsWith("password")
        Next
        Trace.WriteLine("Processing command line: " & strCmd.ToString, "info")

        Dim Profile As New Profile
        Profile.Name = "Database Inspector"
        Profile.WhenLastAccessed = DateTime.Now

        'Get the type of this profile. Default to SQL Server
        Dim strType As String = GetCommandLineVariable(Cmd, "type")
        ' The type string is empty when -type is absent. It is also empty when -type is the last
        ' token, because no value follows it.
        If strType = "" Then
            Profile.Type = ConnectionSettings.ProfileTypes.SqlServer
            Trace.WriteLine("No database type has been specified - Microsoft Sql Server assumed. Use the -type switch to specify a database type.", "info")
        Else
            ' The match against the enum names ignores case. For example, "sqlserver" finds
            ' "SqlServer", and Enum.Parse is then given the exact enum name.
            Profile.Type = ConnectionSettings.ProfileTypes.none
            For Each Type As String In System.Enum.GetNames(GetType(ConnectionSettings.ProfileTypes))
                If Type.ToLower = strType.ToLower Then
                    Profile.Type = System.Enum.Parse(GetType(ConnectionSettings.ProfileTypes), Type)
                    Exit For
                End If
            Next
            ' This test also catches an explicit "-type none". That name matches an enum member
            ' but leaves the type at none, so it is reported as unrecognized.
            If Profile.Type = ConnectionSettings.ProfileTypes.none Then
                Dim strTypes As New Global.SydaRa.Text.StringBuilder(", ", 100, True)
                For Each Type As String In System.Enum.GetNames(GetType(ConnectionSettings.ProfileTypes))
                    ' none is left out of the list of choices shown to the user.
                    If Type <> ConnectionSettings.ProfileTypes.none.ToString Then strTypes.Append(Type.ToString)
                Next
                Throw New Exception("An unrecognized type was provided. Please use one of: " & strTypes.ToString)
            End If
        End If
        'Now, get all the settings based on the type discovered here
        Select Case Profile.Type
            ' Only the file is checked here. Workgroup, username and password stay empty strings
            ' when their flags are missing.
            Case ConnectionSettings.ProfileTypes.MSAccess
                'These settings are specific to Microsoft Access
                Profile.Source.MsAccessFile = GetCommandLineVariable(Cmd, "sourcefile")
                Profile.Source.MsAccessPassword = GetCommandLineVariable(Cmd, "sourcepassword")
                Profile.Source.MsAccessUsername = GetCommandLineVariable(Cmd, "sourceusername")
                Profile.Source.MsAccessWorkgroup = GetCommandLineVariable(Cmd, "sourceworkgroup")

                Profile.Destination.MsAccessFile = GetCommandLineVariable(Cmd, "destinationfile")
                Profile.Destination.MsAccessPassword = GetCommandLineVariable(Cmd, "destinationpassword")
                Profile.Destination.MsAccessUsername = GetCommandLineVariable(Cmd, "destinationusername")
                Profile.Destination.MsAccessWorkgroup = GetCommandLineVariable(Cmd, "destinationworkgroup")

                'Make sure we have the needed properties
                If SourceRequired AndAlso Profile.Source.MsAccessFile = "" Then Throw New Exception("MS Access command lines must include the following flags: -sourcefile")
                ' Each side is validated only when the caller asked for it. A caller that needs
                ' only the source can leave out every destination flag.
                If DestinationRequired AndAlso Profile.Destination.MsAccessFile = "" Then Throw New Exception("MS Access command lines must include the following flags: -destinationfile")

            ' For SQL Server both the server and the database are mandatory. A missing username or
            ' password stays an empty string.
            Case ConnectionSettings.ProfileTypes.SqlServer
                'These settings are specific to Microsoft Sql Server
                Profile.Source.MsSqlPassword = GetCommandLineVariable(Cmd, "sourcepassword")
                Profile.Source.MsSqlDatabase = GetCommandLineVariable(Cmd, "sourcedatabase")
                Profile.Source.MsSqlServer = GetCommandLineVariable(Cmd, "sourceserver")
                Profile.Source.MsSqlUsername = GetCommandLineVariable(Cmd, "sourceusername")

                Profile.Destination.MsSqlPassword = GetCommandLineVariable(Cmd, "destinationpassword")
                Profile.Destination.MsSqlDatabase = GetCommandLineVariable(Cmd, "destinationdatabase")
                Profile.Destination.MsSqlServer = GetCommandLineVariable(Cmd, "destinationserver")
                Profile.Destination.MsSqlUsername = GetCommandLineVariable(Cmd, "destinationusername")

                'Make sure we have the needed properties
                If SourceRequired AndAlso (Profile.Source.MsSqlServer = "" Or Profile.Source.MsSqlDatabase = "") Then Throw New Exception("Sql Server command lines must include the following flags: -sourceserver -sourcedatabase")
                If DestinationRequired AndAlso (Profile.Destination.MsSqlServer = "" Or Profile.Destination.MsSqlDatabase = "") Then Throw New Exception("Sql Server command lines must include the following flags: -destinationserver -destinationdatabase")

            ' Reached by any enum member other than MSAccess and SqlServer that the loop above
            ' matched by name.
            Case Else
                Throw New Exception("Sorry, the '" & Profile.Type.ToString & "' connection type is not supported")

        End Select
        Return Profile
    End Function

    ''' <summary>
    ''' Returns the token that follows the first occurrence of the key, or "" when the key never
    ''' occurs. The key is matched without regard to case.
    ''' </summary>
    Private Shared Function GetCommandLineVariable(ByVal Cmd As String(), ByVal KeyName As String) As String
        ' Lets callers pass "type" or "-type" interchangeably.
        If KeyName.StartsWith("-") = False Then KeyName = "-" & KeyName
        KeyName = KeyName.ToLower
        For i As Integer = 0 To Cmd.Length - 1
            Dim strCmd As String = Cmd(i).ToLower
            ' The bound check skips a key that is the final token. The search then continues in
            ' case the key appears again with a value after it.
            If strCmd = KeyName AndAlso i + 1 < Cmd.Length Then
                Dim strValue As String = Cmd(i + 1)
                ' The quotes are removed only when the value both starts and ends with one. The
                ' trims then strip every leading and trailing quote, so ""x"" becomes x. A lone
                ' quote character becomes "".
                If strValue.StartsWith("""") And strValue.EndsWith("""") Then _
                                    strValue = strValue.TrimStart(Microsoft.VisualBasic.Chr(34)).TrimEnd(Microsoft.VisualBasic.Chr(34))
                ' The next token is returned as is, even when it is itself another flag.
                Return strValue
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Help text describing the Access flags that LoadFromCommandLine reads.
    ''' </summary>
    Public Shared ReadOnly Property MSAccessFlags() As String
        Get
            Return "-sourcefile" & vbCrLf & _
                "The fully qualified path to the source Microsoft Access file (usually with a *.mdb file extension)." & vbCrLf & vbCrLf & _
                "-sourceworkgroup" & vbCrLf & _
                "The fully qualified path to the source Microsoft Access Workgroup file (usually with a *.mdw file extension). If left blank, the default system.mdw file is used." & vbCrLf & vbCrLf & _
                "-sourceusername (optional)" & vbCrLf & _
                "The username used in the connection string to the source database." & vbCrLf & vbCrLf & _
                "-sourcepassword (optional)" & vbCrLf & _
                "The password used in the connection string to the source database." & vbCrLf & vbCrLf & _
                "-destinationfile" & vbCrLf & _
                "The fully qualified path to the destination Microsoft Access file (usually with a *.mdb file extension)." & vbCrLf & vbCrLf & _
                "-destinationworkgroup" & vbCrLf & _
                "The fully qualified path to the destination Microsoft Access Workgroup file (usually with a *.mdw file extension). If left blank, the default system.mdw file is used." & vbCrLf & vbCrLf & _
                "-destinationusername (optional)" & vbCrLf & _
                "The username used in the connection string to the destination database." & vbCrLf & vbCrLf & _
                "-destinationpassword (optional)" & vbCrLf & _
                "The password used in the connection string to the destination database." & vbCrLf & vbCrLf
        End Get
    End Property
    ''' <summary>
    ''' Help text describing the SQL Server flags that LoadFromCommandLine reads.
    ''' </summary>
    Public Shared ReadOnly Property MSSqlServerFlags() As String
        Get
            Return _
                "-sourceserver" & vbCrLf & _
                "The server name of the source database." & vbCrLf & vbCrLf & _
                "-sourcedatabase" & vbCrLf & _
                "The source database name" & vbCrLf & vbCrLf & _
                "-sourceusername (optional)" & vbCrLf & _
                "The username used in the connection string to the source database. If left blank, Trusted Security is assumed." & vbCrLf & vbCrLf & _
                "-sourcepassword (optional)" & vbCrLf & _
                "The password used in the connection string to the source database." & vbCrLf & vbCrLf & _
                "-destinationserver" & vbCrLf & _
                "The server name of the destination database." & vbCrLf & vbCrLf & _
                "-destinationdatabase" & vbCrLf & _
                "The destination database name" & vbCrLf & vbCrLf & _
                "-destinationusername (optional)" & vbCrLf & _
                "The username used in the connection string to the destination database. If left blank, Trusted Security is assumed." & vbCrLf & vbCrLf & _
                "-destinationpassword (optional)" & vbCrLf & _
                "The password used in the connection string to the destination database." & vbCrLf & vbCrLf
        End Get
    End Property
    ''' <summary>
    ''' Help text for flags that LoadFromCommandLine does not parse itself.
    ''' </summary>
    Public Shared ReadOnly Property GeneralFlags() As String
        Get
            Return _
                "-saveto" & vbCrLf & _
                "The fully qualified file name to which you wish to save the generated Sql Script file." & vbCrLf & vbCrLf & _
                "-logto" & vbCrLf & _
                "The fully qualified path name to save the trace output to. If not supplied, then a default log file called 'Log.html' is created alongside the DBInspector.exe executable file." & vbCrLf & vbCrLf & _
                "-profile" & vbCrLf & _
                "Rather than passing all the connection flags, you can pass the name of an existing Database Inspector Profile using the -profile flag. Not only does this make the command line easier, but it also allows the system to apply any Rules or Mappings which you may have created for this profile." & vbCrLf & vbCrLf
        End Get
    End Property
#End Region
End Class
End Namespace
