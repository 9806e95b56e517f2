Imports SydaRa.DB.DBInspector.Rules

''' <summary>
''' The profile's rules, and how the engine applies them to the commands of a compare.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Builds a command whose description is the type name, a space and the object name, and
    ''' appends each SQL string as its own line in the given order.
    ''' </summary>
    Private Shared Function Cmd(ByVal Type As SqlCommand.SqlCommandTypes, ByVal Name As String, ByVal ParamArray Sql() As String) As SqlCommand
        Dim C As New SqlCommand(Type, Name, Type.ToString() & " " & Name)
        C.SQL.AddRange(Sql)
        Return C
    End Function

    ''' <summary>
    ''' Creates a rule of type T and sets its name match, object name and command types, so each
    ''' test sets only what it checks.
    ''' </summary>
    Private Shared Function Rule(Of T As {BaseRule, New})(ByVal Match As NameMatchTypes, ByVal Name As String, ByVal ParamArray Types() As SqlCommand.SqlCommandTypes) As T
        Dim R As New T
        R.NameMatchType = Match
        R.ObjectName = Name
        R.ObjectTypes = Types
        Return R
    End Function

    <Fact>
    Public Sub RulesMatchByTypeAndName()
        Dim Orders As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.CreateTable, "Orders")
        ' Each call makes a new Ignore rule for CreateTable and applies it to the same Orders
        ' command, so Orders.Ignore builds up across the calls below.
        Dim Matches = Function(Match As NameMatchTypes, Name As String) Rule(Of Ignore)(Match, Name, SqlCommand.SqlCommandTypes.CreateTable).Apply(Orders)

        ' Plain name matching ignores case ("ORDERS", "oRD" and "DERS" all match Orders), and an
        ' empty name with matches accepts any name.
        Assert.True(Matches(NameMatchTypes.matches, ""))
        Assert.True(Matches(NameMatchTypes.matches, "ORDERS"))
        Assert.False(Matches(NameMatchTypes.matches, "Order"))
        Assert.True(Matches(NameMatchTypes.startswith, "oRD"))
        Assert.False(Matches(NameMatchTypes.startswith, "ders"))
        Assert.True(Matches(NameMatchTypes.endswith, "DERS"))
        Assert.False(Matches(NameMatchTypes.endswith, "Ord"))
        Assert.True(Matches(NameMatchTypes.doesnotmatch, "Customers"))
        Assert.False(Matches(NameMatchTypes.doesnotmatch, "orders"))
        ' Regex matching keeps case, so "^ord" fails, and an invalid pattern such as "Ord[" makes
        ' Apply return False rather than throw.
        Assert.True(Matches(NameMatchTypes.regex, "^Ord.*s$"))
        Assert.False(Matches(NameMatchTypes.regex, "^ord"))
        Assert.False(Matches(NameMatchTypes.regex, "Ord["))
        ' Even an empty name that matches everything is refused when the command's type is not
        ' among the rule's types.
        Dim OtherTypes As Ignore = Rule(Of Ignore)(NameMatchTypes.matches, "", SqlCommand.SqlCommandTypes.CreateView, SqlCommand.SqlCommandTypes.UpdateTable)
        Assert.False(OtherTypes.Apply(Orders))
        Assert.True(Orders.Ignore) ' set by the first match, kept by every rule that did not match
    End Sub

    <Fact>
    Public Sub IgnoreWhiteSpaceIgnoresOnlyWhiteSpaceAndAlterDifferences()
        Dim R As IgnoreWhiteSpace = Rule(Of IgnoreWhiteSpace)(NameMatchTypes.matches, "", SqlCommand.SqlCommandTypes.UpdateStoredProcedure)
        Dim Current As String = "create procedure pClean" & vbCrLf & vbTab & "AS DELETE FROM Orders"

        ' The proposed SQL differs from the current text only in case, spacing, line breaks and
        ' ALTER against CREATE, so the rule sets Ignore.
        Dim Same As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.UpdateStoredProcedure, "pClean", "ALTER PROCEDURE pClean ", "as  delete from Orders")
        Same.DescriptionOfCurrentObject.Append(Current)
        Assert.True(R.Apply(Same))
        Assert.True(Same.Ignore)

        ' Apply returns True because the rule's type and name fit, but the extra WHERE clause is a
        ' real change, so Ignore stays False.
        Dim Changed As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.UpdateStoredProcedure, "pClean", "ALTER PROCEDURE pClean AS DELETE FROM Orders WHERE 1=0")
        Changed.DescriptionOfCurrentObject.Append(Current)
        Assert.True(R.Apply(Changed))
        Assert.False(Changed.Ignore)

        ' Same text as before, but UpdateView is not among the rule's types, so Apply returns
        ' False and the command is left alone.
        Dim View As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.UpdateView, "pClean", "ALTER PROCEDURE pClean AS DELETE FROM Orders")
        View.DescriptionOfCurrentObject.Append(Current)
        Assert.False(R.Apply(View))
        Assert.False(View.Ignore)
    End Sub

    <Fact>
    Public Sub ReplaceTextReplacesByRegexIgnoringCase()
        Dim R As ReplaceText = Rule(Of ReplaceText)(NameMatchTypes.matches, "", SqlCommand.SqlCommandTypes.CreateTable)
        R.Name = "No owner"
        R.FromText = "\[dbo\]\."
        R.ToText = ""
        Dim Orders As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.CreateTable, "Orders", "CREATE TABLE [DBO].[Orders](Id INT);", "GRANT SELECT ON [Orders] TO public", "ALTER TABLE [dbo].[Orders] ADD Note TEXT;")

        ' FromText is a regex matched without case, so "[DBO]." in the first line is removed as
        ' well as "[dbo]." in the third.
        Assert.True(R.Apply(Orders))
        Assert.Equal(New Object() {"CREATE TABLE [Orders](Id INT);", "GRANT SELECT ON [Orders] TO public", "ALTER TABLE [Orders] ADD Note TEXT;"}, Orders.SQL.ToArray())
        Dim Message As String = "The rule 'No owner' has replaced the text '\[dbo\]\.' with ''"
        ' One message is written for each line that changed, joined by CRLF; the GRANT line has no
        ' match and adds none.
        Assert.Equal(Message & vbCrLf & Message, Orders.ReplaceTextRuleMsg.ToString())
        ' Nothing is left to replace, so Apply returns False, showing that ReplaceText reports
        ' whether any text was replaced.
        Assert.False(R.Apply(Orders))
    End Sub

    ''' <summary>
    ''' Wraps the engine's ByRef outputs in a tuple, with a fresh Hashtable on each call.
    ''' </summary>
    Private Shared Function ApplyRules(ByVal E As Engine, ByVal MaximumRules As Integer) As (Counts As Hashtable, Applied As Integer, Ignored As Integer)
        Dim Counts As New Hashtable
        Dim Applied, Ignored As Integer
        E.ApplyRulesToDifference(MaximumRules, Counts, Applied, Ignored)
        Return (Counts, Applied, Ignored)
    End Function

    <Fact>
    Public Sub EngineAppliesAtMostMaximumRulesToTheOriginalSql()
        Dim E As New Engine
        E.CurrentProfile = New Profile("Rules", Date.Now)
        E.Inspector2 = New MSSqlInspector(New MSSqlServer())
        Dim Table As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.CreateTable, "Orders", "CREATE TABLE Orders(Id INT)")
        Dim View As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.UpdateView, "vTotals", "ALTER VIEW vTotals AS SELECT 1 AS a")
        Dim Proc As SqlCommand = Cmd(SqlCommand.SqlCommandTypes.UpdateStoredProcedure, "pClean", "ALTER PROCEDURE pClean AS SELECT 1")
        For Each C As SqlCommand In {Table, View, Proc}
            ' Saves each command's SQL before any rule runs, so a later run can start again from
            ' this text.
            C.BackupSql()
            E.Inspector2.PendingSql.Add(C)
        Next
        Dim Archive As ReplaceText = Rule(Of ReplaceText)(NameMatchTypes.matches, "", SqlCommand.SqlCommandTypes.CreateTable)
        Archive.FromText = "Orders"
        Archive.ToText = "OrdersArchive"
        E.CurrentProfile.Rules.Add(Archive)
        E.CurrentProfile.Rules.Add(Rule(Of Ignore)(NameMatchTypes.startswith, "p", SqlCommand.SqlCommandTypes.UpdateStoredProcedure))
        For i As Integer = 1 To 3
            E.CurrentProfile.Rules.Add(Rule(Of Ignore)(NameMatchTypes.matches, "", SqlCommand.SqlCommandTypes.MirrorData))
        Next
        ' The sixth rule ignores everything, but only when six rules are allowed.
        E.CurrentProfile.Rules.Add(Rule(Of Ignore)(NameMatchTypes.matches, "", SqlCommand.SqlCommandTypes.CreateTable, SqlCommand.SqlCommandTypes.UpdateView, SqlCommand.SqlCommandTypes.UpdateStoredProcedure))

        ' Six rules: the ReplaceText on Table, the "p" Ignore on Proc and the sixth rule on all
        ' three commands give 5 applications; the three MirrorData rules match nothing; all 3
        ' commands end ignored, leaving Counts empty.
        Dim Six = ApplyRules(E, 6)
        Assert.Equal(3, Six.Ignored)
        Assert.Equal(5, Six.Applied)
        Assert.Empty(Six.Counts)

        Dim Five = ApplyRules(E, 5)
        ' The second run yields a single "Archive" rather than "OrdersArchiveArchive", so the
        ' engine restarts from the saved SQL.
        Assert.Equal("CREATE TABLE OrdersArchive(Id INT)", Table.SQL(0))
        ' View was ignored in the six-rule run, so Ignore is reset before rules are applied again.
        Assert.False(View.Ignore)
        Assert.True(Proc.Ignore)
        Assert.Equal(1, Five.Ignored)
        Assert.Equal(2, Five.Applied)
        ' Here Counts holds one entry for each type of command left unignored: Table and View.
        Assert.Equal(2, Five.Counts.Count)
        Assert.Equal(1, Five.Counts(SqlCommand.SqlCommandTypes.CreateTable))
        Assert.Equal(1, Five.Counts(SqlCommand.SqlCommandTypes.UpdateView))
    End Sub

End Class
