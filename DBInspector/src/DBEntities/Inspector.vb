' Compares the schemas of two databases and queues the SQL statements that would make a target
' match a source. Load fills Tables by reading each table's columns from a one-row query, and
' fills PrimaryKeys through LoadIndexes. Both inspectors must be loaded before Compare runs on the
' source, with the target passed in. Compare writes SqlCommand entries into the target's
' PendingSql, using the target's TableExists, ColumnExists, ColumnMatches and GetPrimaryKeyName
' lookups and this inspector's generators for CREATE TABLE and ALTER TABLE text. The DBEntities
' types are plain holders for tables, columns, key indexes and queued commands.
Imports SydaRa
Namespace DBEntities
    Public Enum DBProviders
        MSAccess
        MSSQLServer
    End Enum

    Public Class Column

        ''' <summary>
        ''' Returns the stored name, or with IncludeSquareBrackets adds a missing opening or closing
        ''' bracket independently: Id gives [Id], [Id] stays [Id], and Id] gives [Id]. Inner
        ''' brackets are not doubled, unlike the quoting in Inspector.Load.
        ''' </summary>
        Overloads Property Name(Optional ByVal IncludeSquareBrackets As Boolean = False) As String
            Get
                Dim r As String = _Name
                If IncludeSquareBrackets Then
                    If Not r.StartsWith("[") Then r = "[" & r
                    If Not r.EndsWith("]") Then r = r & "]"
                End If
                Return r
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property
        Private _Name As String
        ''' <summary>
        ''' Filled from DataColumn.DataType, MaxLength and AutoIncrement in Inspector.Load;
        ''' ColumnMatches compares all five attributes, so any difference marks the column for ALTER
        ''' COLUMN.
        ''' </summary>
        Public ColumnType As Type
        Public PrimaryKey As Boolean
        Public MaxLength As Long
        Public AutoIncrement As Boolean
        Sub New(ByVal Name As String, ByVal ColumnType As Type, ByVal PrimaryKey As Boolean, ByVal MaxLength As Long, ByVal AutoIncrement As Boolean)
            Me.Name = Name
            Me.ColumnType = ColumnType
            Me.PrimaryKey = PrimaryKey
            Me.MaxLength = MaxLength
            Me.AutoIncrement = AutoIncrement
        End Sub
    End Class

    ''' <summary>
    ''' One primary key index as loaded by Inspector.LoadIndexes; Table is matched
    ''' case-insensitively against table names to find the constraint name to drop.
    ''' </summary>
    Public Class Index
        Public Name As String
        Public PrimaryKey As Boolean
        Public Table As String
        Sub New(ByVal Table As String, ByVal name As String, ByVal PrimaryKey As Boolean)
            Me.Table = Table
            Me.Name = name
            Me.PrimaryKey = PrimaryKey
        End Sub
    End Class

    ''' <summary>
    ''' Columns holds Column objects in the order the one-row query returned them, which also sets
    ''' the order of the primary key signature in Compare.
    ''' </summary>
    Public Class Table

        Overloads Property Name(Optional ByVal IncludeSquareBrackets As Boolean = False) As String
            Get
                Dim r As String = _Name
                If IncludeSquareBrackets Then
                    If Not r.StartsWith("[") Then r = "[" & r
                    If Not r.EndsWith("]") Then r = r & "]"
                End If
                Return r
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property
        Private _Name As String
        Public Columns As ArrayList
        Public DBProvider As DBProviders
        Sub New(ByVal Name As String)
            Me.Name = Name
            Columns = New ArrayList
        End Sub
    End Class

    ''' <summary>
    ''' A queued change: Type and Description describe it, and SQL lists statements to run in order.
    ''' The constructor adds its statement as the first entry, and Compare may append more, as with
    ''' the drop-then-add of a primary key.
    ''' </summary>
    Public Class SqlCommand
        Public Enum SqlCommandTypes
            UpdateTable
            CreateTable
            UpdatePrimaryKey
            CreatePrimaryKey
            CreateColumn
            UpdateColumn
        End Enum
        Public SQL As New ArrayList
        Public Description As String = ""
        Public Type As SqlCommandTypes
        Sub New(ByVal Type As SqlCommandTypes, ByVal Description As String, ByVal SQL As String)
            Me.Type = Type
            Me.Description = Description
            Me.SQL.Add(SQL)
        End Sub
    End Class
End Namespace

Public Class Inspector
    ''' <summary>
    ''' Replaced with a new list on each Load, so a reload drops the earlier tables.
    ''' </summary>
    Public Tables As New ArrayList
    Private DBProvider As DBEntities.DBProviders
    ''' <summary>
    ''' Filled only by Compare when this inspector is the target; each Compare run clears it first.
    ''' </summary>
    Public PendingSql As New ArrayList
    ''' <summary>
    ''' Index entries for primary keys only, refilled by LoadIndexes and read by GetPrimaryKeyName.
    ''' </summary>
    Public PrimaryKeys As New ArrayList

    Sub New(ByVal Type As DBEntities.DBProviders)
        DBProvider = Type
    End Sub

    ''' <summary>
    ''' Returns Nothing when no table has the same name, ignoring case.
    ''' </summary>
    Public Function TableExists(ByVal T As DBInspector.DBEntities.Table) As DBInspector.DBEntities.Table
        For Each Tab As DBInspector.DBEntities.Table In Tables
            If Tab.Name.ToLower = T.Name.ToLower Then Return Tab
        Next
    End Function

    ''' <summary>
    ''' Matches by exact, case-sensitive name and returns Nothing when no column matches; Compare
    ''' uses it to choose between ADD COLUMN and the ColumnMatches check.
    ''' </summary>
    Public Function ColumnExists(ByVal T As DBEntities.Table, ByVal C As DBEntities.Column) As DBEntities.Column
        For Each Col As DBEntities.Column In T.Columns
            If Col.Name = C.Name Then Return Col
        Next
    End Function

    ''' <summary>
    ''' Returns a column only when name, auto-increment flag, exact type, MaxLength and primary key
    ''' flag all agree; Nothing means the column exists but differs.
    ''' </summary>
    Public Function ColumnMatches(ByVal T As DBEntities.Table, ByVal C As DBEntities.Column) As DBEntities.Column
        For Each Col As DBEntities.Column In T.Columns
            If Col.Name = C.Name And Col.AutoIncrement = C.AutoIncrement And Col.ColumnType Is C.ColumnType And Col.MaxLength = C.MaxLength And Col.PrimaryKey = C.PrimaryKey Then Return Col
        Next
    End Function

    ''' <summary>
    ''' Walks this inspector's tables as the source. Tables and columns that exist only in the
    ''' target are left alone; missing tables get CREATE TABLE, missing columns ADD COLUMN and
    ''' differing columns ALTER COLUMN, all queued in the target's PendingSql in table order, so a
    ''' table's creation comes before its key command.
    ''' </summary>
    Public Sub Compare(ByVal DatabaseToCopyInto As Inspector)
        DatabaseToCopyInto.PendingSql.Clear()
        For Each Tab As DBEntities.Table In Me.Tables
            Dim Tab2 As DBEntities.Table = DatabaseToCopyInto.TableExists(Tab)
            Dim CreateSQL As String
            If Tab2 Is Nothing Then
                CreateSQL = GenerateCreateTableSQL(Tab)
                If CreateSQL <> "" Then
                    DatabaseToCopyInto.PendingSql.Add( _
                        New DBEntities.SqlCommand(DBInspector.DBEntities.SqlCommand.SqlCommandTypes.CreateTable, _
                        "Create table " & Tab.Name _
                        , CreateSQL) _
                    )
                End If
            Else
                For Each Col As DBEntities.Column In Tab.Columns
                    Dim Col2 As DBEntities.Column = DatabaseToCopyInto.ColumnExists(Tab2, Col)
                    If Col2 Is Nothing Then
                        DatabaseToCopyInto.PendingSql.Add( _
                            New DBEntities.SqlCommand(DBInspector.DBEntities.SqlCommand.SqlCommandTypes.CreateColumn, _
                            "Create column " & Tab.Name & "." & Col.Name _
                            , GenerateCreateColumnSQL(Tab, Col)) _
                        )
                    Else
                        If DatabaseToCopyInto.ColumnMatches(Tab2, Col) Is Nothing Then
                            DatabaseToCopyInto.PendingSql.Add( _
                                New DBEntities.SqlCommand(DBInspector.DBEntities.SqlCommand.SqlCommandTypes.UpdateColumn, "Update column " & Tab.Name & "." & Col.Name, GenerateAppendColumnSQL(Tab, Col)) _
                            )
                        End If
                    End If
                Next
            End If

            'CHECK PRIMARY KEY
            Dim PrimarySignature As New SydaRa.Text.StringBuilder(",", 100)
            ' The signature is the bracketed names of the key columns in column order; for a
            ' missing target table the second signature stays empty, so any source key produces a
            ' key command.
            For Each Col As DBEntities.Column In Tab.Columns
                If Col.PrimaryKey Then PrimarySignature.Append(Col.Name(True))
            Next

            Dim PrimarySignature2 As New SydaRa.Text.StringBuilder(",", 100)
            If Not Tab2 Is Nothing Then
                For Each Col As DBEntities.Column In Tab2.Columns
                    If Col.PrimaryKey Then PrimarySignature2.Append(Col.Name(True))
                Next
            End If

            If PrimarySignature.ToString <> PrimarySignature2.ToString Then
                Dim SqlC As DBEntities.SqlCommand
                ' Looks up the target's existing constraint name, which needs the target's
                ' LoadIndexes to have run. GetPrimaryKeyName returns Nothing when none is found,
                ' and Nothing compares equal to an empty string in VB, so that case takes the
                ' create branch.
                Dim CommandName As String = DatabaseToCopyInto.GetPrimaryKeyName(Tab)
                Dim DropSql As String
                If CommandName <> "" Then
                    DropSql = "ALTER TABLE " & Tab.Name(True) & " DROP CONSTRAINT " & CommandName & ";"
                    SqlC = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.UpdatePrimaryKey, "Update " & Tab.Name() & " primary key to " & PrimarySignature.ToString & " (previously " & PrimarySignature2.ToString & ")", DropSql)
                Else
                    ' The first SQL entry is an empty string here, with the ADD statement appended
                    ' after it.
                    SqlC = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.CreatePrimaryKey, "Create " & Tab.Name() & " primary key to " & PrimarySignature.ToString & " (previously " & PrimarySignature2.ToString & ")", "")
                End If
                ' The new constraint is always named PrimaryKey, whatever name the target used
                ' before. A source table without a key only has the old one dropped.
                If PrimarySignature.Length > 0 Then SqlC.SQL.Add("ALTER TABLE " & Tab.Name(True) & " ADD CONSTRAINT PrimaryKey PRIMARY KEY(" & PrimarySignature.ToString & ");")
                DatabaseToCopyInto.PendingSql.Add(SqlC)
            End If
        Next
    End Sub

    Public Function GenerateCreateColumnSQL(ByVal T As DBEntities.Table, ByVal C As DBEntities.Column) As String
        Dim SQL As New SydaRa.Text.StringBuilder(vbCrLf, 100)
        ' Gives, for example, ALTER TABLE [Orders] ADD COLUMN [Notes] MEMO; for a string column
        ' longer than 250.
        Return "ALTER TABLE " & T.Name(True) & " ADD COLUMN " & GetDBColumnDescription(C) & ";"
    End Function

    Public Function GenerateAppendColumnSQL(ByVal T As DBEntities.Table, ByVal C As DBEntities.Column) As String
        Dim SQL As New SydaRa.Text.StringBuilder(vbCrLf, 100)
        ' Same shape as GenerateCreateColumnSQL but with ALTER COLUMN, restating the full source
        ' definition rather than only the attributes that differ.
        Return "ALTER TABLE " & T.Name(True) & " ALTER COLUMN " & GetDBColumnDescription(C) & ";"
    End Function


    ''' <summary>
    ''' Joins the column descriptions into one statement, giving the builders a line break and a
    ''' comma plus line break. No key clause is added here, since Compare queues the key separately.
    ''' </summary>
    Public Function GenerateCreateTableSQL(ByVal T As DBEntities.Table) As String
        Dim SQL As New SydaRa.Text.StringBuilder(vbCrLf, 100)
        Dim Cols As New SydaRa.Text.StringBuilder("," & vbCrLf, 100)
        SQL.Append("CREATE TABLE " & T.Name(True) & "(")
        For Each C As DBEntities.Column In T.Columns
            Cols.Append(GetDBColumnDescription(C))
        Next
        SQL.Append(Cols.ToString)
        SQL.Append(");")
        Return SQL.ToString
    End Function

    ''' <summary>
    ''' Maps the .NET type full name to a column type: strings up to 250 become TEXT(n) and longer
    ''' ones MEMO, so MaxLength 50 gives [Code] TEXT(50); Integer and Short share INT, with IDENTITY
    ''' when AutoIncrement. A type not listed leaves exp unset, and the result is just the bracketed
    ''' name and a space.
    ''' </summary>
    Private Function GetDBColumnDescription(ByVal C As DBEntities.Column) As String
        Dim exp As String
        Select Case C.ColumnType.ToString
            Case GetType(String).ToString
                If C.MaxLength > 250 Then
                    exp = "MEMO"
                Else
                    exp = "TEXT(" & C.MaxLength & ")"
                End If
            Case GetType(DateTime).ToString, GetType(Date).ToString
                exp = "DATETIME"
            Case GetType(Boolean).ToString
                exp = "BIT"
            Case GetType(Integer).ToString, GetType(Short).ToString
                If C.AutoIncrement Then
                    exp = "INT IDENTITY"
                Else
                    exp = "INT"
                End If
            Case GetType(Long).ToString
                exp = "BIGINT"
            Case GetType(Decimal).ToString
                exp = "CURRENCY"
            Case GetType(Double).ToString
                exp = "DOUBLE"
            Case GetType(Single).ToString
                exp = "REAL"
            Case GetType(Byte).ToString
                exp = "BYTE"
            Case GetType(Guid).ToString
                exp = "UNIQUEIDENTIFIER"
            Case GetType(Byte()).ToString
                exp = "LONGBINARY"
        End Select
        Return C.Name(True) & " " & exp
    End Function

    Public Sub LoadIndexes(ByVal DB As SydaRa.DB.BaseDatabase)
        PrimaryKeys.Clear()
        ' The three arguments name the result columns read below; only rows whose primary_key
        ' value converts to True are kept.
        Dim DT As DataTable = DB.db_GetPrimaryKeys("table_name", "index_name", "primary_key")

        For Each Row As DataRow In DT.Rows
            If Conversion.ToBoolean(Row("primary_key")) Then
                PrimaryKeys.Add(New DBEntities.Index(Conversion.ToText(Row("table_name")), Conversion.ToText(Row("index_name")), True))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the name of the first stored key whose table matches case-insensitively, or Nothing
    ''' after the loop when none does.
    ''' </summary>
    Public Function GetPrimaryKeyName(ByVal T As DBEntities.Table) As String
        For Each Idx As DBEntities.Index In Me.PrimaryKeys
            If Idx.Table.ToLower = T.Name.ToLower Then
                Return Idx.Name
            End If
        Next
    End Function

    Public Sub Load(ByVal DB As SydaRa.DB.BaseDatabase)
        Trace.WriteLine("Loading schema for " & DB.DBConn.Database)

        ' A failure here is only traced, leaving PrimaryKeys empty or partial, since LoadIndexes
        ' cleared it first; Compare then may find no existing constraint name to drop.
        Try
            Me.LoadIndexes(DB)
        Catch ex As Exception
            Trace.WriteLine("The indexes could not be loaded: " & ex.ToString, "error")
        End Try
        Dim DT As DataTable = DB.db_GetTables
        Tables = New ArrayList(DT.Rows.Count)
        For Each DR As DataRow In DT.Rows
            ' Checked per row, so a result with no rows never throws.
            If DT.Columns.Count > 1 Then
                Throw New Exception("The inspector expects only one returned column for db_GetTables()")
            Else
                Dim Name As String = Conversion.ToText(DR(0))
                Dim T As New DBEntities.Table(Name)
                Trace.WriteLine("Checking " & Name & "...")
                'LOADS TABLE INFORMATION
                Dim QuotedName As String = Name
                ' Wraps the name in brackets and doubles any closing bracket inside, so My]Tab
                ' becomes [My]]Tab]; a name already starting with [ and ending with ] is used as
                ' it stands.
                If Not (QuotedName.StartsWith("[") And QuotedName.EndsWith("]")) Then QuotedName = "[" & QuotedName.Replace("]", "]]") & "]"
                ' Only the column schema of the result is used; top 1 keeps the data fetched to at
                ' most one row.
                Dim Data As DataTable = DB.GetDT("select top 1 * from " & QuotedName, True)
                For Each Col As DataColumn In Data.Columns
                    ' A column is a key when it appears in the DataTable's PrimaryKey array.
                    ' DataColumn.MaxLength is -1 for non-string columns, and that value is carried
                    ' into ColumnMatches.
                    Dim PrimaryKey As Boolean = Array.IndexOf(Data.PrimaryKey, Col) <> -1
                    Dim C As New DBEntities.Column(Col.ColumnName, Col.DataType, PrimaryKey, Col.MaxLength, Col.AutoIncrement)
                    T.Columns.Add(C)
                Next
                Me.Tables.Add(T)
            End If
        Next
    End Sub
End Class
