' Defines serializable rules that act on SqlCommand objects. Each rule holds a filter made of the
' command types in ObjectTypes and an ObjectName compared according to NameMatchType, and every
' Apply checks that filter through IsMatch first. ReplaceText rewrites SQL lines by regular
' expression, Ignore flags matching commands, and IgnoreWhiteSpace flags them only when their SQL
' equals the current object description apart from white space and ALTER versus CREATE.
Imports System.Text.RegularExpressions
Imports SydaRa.DB.DBInspector.DBEntities
Imports System.Text

Namespace DBInspector.Rules

    <Serializable()> Public MustInherit Class BaseRule

        Public Name As String = ""

#Region "Propeties that determine when to apply the rule"
        Public ObjectTypes() As SqlCommand.SqlCommandTypes
        Public ObjectName As String = ""
        Public NameMatchType As NameMatchTypes = NameMatchTypes.matches

#End Region

#Region "MustOverride methods"
        MustOverride ReadOnly Property FriendlyName() As String

        ''' <summary>
        ''' Applies the rule
        ''' </summary>
        ''' <returns>true if rule was applied</returns>
        MustOverride Function Apply(ByRef SqlCmd As SqlCommand) As Boolean
#End Region

        ''' <summary>
        ''' Returns true if this rule should be applied
        ''' </summary>
        Protected Function IsMatch(ByVal SqlCmd As SqlCommand) As Boolean
            Dim ok As Boolean

            ' ObjectTypes must be assigned, because Array.IndexOf throws on Nothing. A command
            ' whose Type is not listed never matches, whatever its name.
            If Array.IndexOf(ObjectTypes, SqlCmd.Type) = -1 Then Return False

            ' Every comparison except regex is case-insensitive. With an empty ObjectName,
            ' startswith, endswith and matches accept any name, while doesnotmatch accepts any
            ' non-empty name.
            Select Case NameMatchType
                Case NameMatchTypes.doesnotmatch
                    ok = ObjectName.ToLower <> SqlCmd.ObjectName.ToLower
                Case NameMatchTypes.endswith
                    ok = SqlCmd.ObjectName.ToLower.EndsWith(ObjectName.ToLower)
                Case NameMatchTypes.matches
                    If ObjectName = "" Then
                        ok = True
                    Else
                        ok = ObjectName.ToLower = SqlCmd.ObjectName.ToLower
                    End If
                Case NameMatchTypes.startswith
                    ok = SqlCmd.ObjectName.ToLower.StartsWith(ObjectName.ToLower)
                Case NameMatchTypes.regex
                    ' An invalid pattern throws here; the exception is swallowed and ok stays
                    ' False, so the rule never applies. The regex test is case-sensitive and
                    ' unanchored.
                    Try
                        Dim r As New Regex(ObjectName)
                        ok = r.IsMatch(SqlCmd.ObjectName)
                    Catch
                    End Try
            End Select

            Return ok

        End Function

        ''' <summary>
        ''' CreateInstance needs a public parameterless constructor, and the new rules keep their
        ''' field defaults, so ObjectTypes stays Nothing until it is configured.
        ''' </summary>
        Public Shared Function LoadRulesFromAssembly() As ArrayList
            Dim rules As New ArrayList

            Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(BaseRule))
            Dim t As Type
            For Each t In thisAssembly.GetTypes
                If t.IsSubclassOf(GetType(BaseRule)) AndAlso Not t.IsAbstract Then
                    Dim typeName As String = t.FullName
                    Dim r As BaseRule = CType(thisAssembly.CreateInstance(typeName), BaseRule)
                    rules.Add(r)
                End If
            Next

            Return rules
        End Function

    End Class


    <Serializable()> Public Class ReplaceText
        Inherits BaseRule

        Public FromText As String = ""
        Public ToText As String = ""

        Public Overrides ReadOnly Property FriendlyName() As String
            Get
                Return "Replace Text"
            End Get
        End Property

        Public Overrides Function Apply(ByRef SqlCmd As SqlCommand) As Boolean
            Dim applied As Boolean = False

            If IsMatch(SqlCmd) Then
                Dim index As Integer
                For index = 0 To SqlCmd.SQL.Count - 1
                    Dim before As String = CStr(SqlCmd.SQL.Item(index))
                    Dim after As String = before
                    ' FromText is a pattern and ToText a replacement, applied to each line
                    ' separately, so no match spans two lines. For example, FromText "dbo\." with
                    ' an empty ToText turns "select * from DBO.Orders" into "select * from
                    ' Orders".
                    after = System.Text.RegularExpressions.Regex.Replace(after, _
                                        Me.FromText, _
                                        Me.ToText, _
                                        RegexOptions.IgnoreCase)
                    If before <> after Then
                        SqlCmd.SQL.Item(index) = CStr(after)
                        ' One message is appended for each changed line, with no separator between
                        ' messages.
                        SqlCmd.ReplaceTextRuleMsg.Append("The rule '" & Me.Name & "' has replaced the text '" & Me.FromText & "' with '" & Me.ToText & "'")
                        applied = True
                    End If
                Next
            End If

            Return applied
        End Function

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    <Serializable()> Public Class IgnoreWhiteSpace
        Inherits Ignore

        Public Overrides ReadOnly Property FriendlyName() As String
            Get
                Return "Do not match differences in white space"
            End Get
        End Property

        ''' <summary>
        ''' Returns whether the filter matched, not whether the command was ignored; differing
        ''' content leaves Ignore as it was.
        ''' </summary>
        Public Overloads Overrides Function Apply(ByRef SqlCmd As SqlCommand) As Boolean
            Dim matched As Boolean = IsMatch(SqlCmd)

            If matched Then
                Dim line As String
                Dim s As String = ""
                Dim source As String

                source = SqlCmd.DescriptionOfCurrentObject.ToString()

                For Each line In SqlCmd.SQL
                    s &= line
                Next
                ' Lines are joined without separators, and "alter " becomes "create ", so an ALTER
                ' script can equal a CREATE definition.
                s = s.ToLower.Replace("alter ", "create ")
                source = source.ToLower.Replace("alter ", "create ")

                ' "CREATE  VIEW v AS" and "alter view v" followed by a newline and "as" both
                ' reduce to "createviewvas".
                Dim r As New Regex("\s")
                s = r.Replace(s, "")
                source = r.Replace(source, "")
                If s = source Then
                    SqlCmd.Ignore = True
                End If
            End If

            Return matched
        End Function
    End Class

    <Serializable()> Public Class Ignore
        Inherits BaseRule

        Public Overrides ReadOnly Property FriendlyName() As String
            Get
                Return "Ignore"
            End Get
        End Property

        Public Overrides Function Apply(ByRef SqlCmd As SqlCommand) As Boolean
            Dim matched As Boolean = IsMatch(SqlCmd)
            ' Or-ing keeps the flag set once any earlier rule has set it, and this rule never
            ' clears it.
            SqlCmd.Ignore = SqlCmd.Ignore Or matched
            Return matched
        End Function
    End Class

    Public Enum NameMatchTypes
        matches
        startswith
        endswith
        doesnotmatch
        regex
    End Enum

End Namespace
