Imports SydaRa.Text

Namespace DBInspector.DBEntities
''' <summary>
''' One index on a table, with its options and column names.
''' </summary>
Public Class Index

#Region " Public Members "

    Public Name As String
    Public PrimaryKey As Boolean
    Public Table As String
    Public Clustered As Boolean
    Public NonClustered As Boolean
    Public Unique As Boolean
    Public IgnoreDuplicateKeys As Boolean
    Public ColumnNames As New ArrayList

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Used for primary keys. Every option stays False and ColumnNames stays empty.
    ''' </summary>
    Public Sub New(ByVal Table As String, ByVal Name As String, ByVal PrimaryKey As Boolean)
        Me.Table = Table
        Me.Name = Name
        Me.PrimaryKey = PrimaryKey
    End Sub

    Public Sub New(ByVal Table As String, ByVal Name As String, ByVal Clustered As Boolean, ByVal NonClustered As Boolean, ByVal Unique As Boolean, ByVal IgnoreDuplicateKeys As Boolean, ByVal ColumnNames As ArrayList)
        Me.Table = Table
        Me.Name = Name
        Me.PrimaryKey = False
        Me.Clustered = Clustered
        Me.NonClustered = NonClustered
        Me.Unique = Unique
        Me.IgnoreDuplicateKeys = IgnoreDuplicateKeys
        ' Keeps the caller's list itself, so later changes to it show here.
        Me.ColumnNames = ColumnNames
    End Sub

#End Region

#Region " HasColumns "

    ''' <summary>
    ''' Determines whether this index has the specified column(s)
    ''' </summary>
    ''' <param name="Cols">The columns to compare this index with</param>
    ''' <returns>True if the index contains exactly these columns</returns>
    Public Function HasColumns(ByVal Cols As ArrayList) As Boolean
        'Check to see if whether the number of columns match
        If ColumnNames.Count <> Cols.Count Then
            Return False
        End If

        'Check to see whether all indexes in my collection exist in the other collection
        For Each Col As String In ColumnNames
            If Cols.IndexOf(Col) = -1 Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region " Generate Create Index Sql "

    ''' <summary>
    ''' Returns SQL code that can be used to (re)create the current index on another database
    ''' </summary>
    ''' <param name="DestinationIndex">An instance of the index record on the destination database (if existing)</param>
    Public Function GenerateCreateIndexSql(ByVal DestinationIndex As Index) As String

        'Variables
        Dim Sql As String
        Dim Name As String = Me.Name
        Dim Cols As New StringBuilder(", ", 100, True)
        Dim Opt As New StringBuilder(", ", 100, True)

        'Format the table and columns with square brackets as necessary
        Dim Table As String = Me.Table
        If Table.StartsWith("[") = False Then
            Table = "[" & Table
        End If
        If Table.EndsWith("]") = False Then
            Table = Table & "]"
        End If
        If Name.StartsWith("[") = False Then
            Name = "[" & Name
        End If
        If Name.EndsWith("]") = False Then
            Name = Name & "]"
        End If
        For Each Col As String In ColumnNames
            'Format the columns with square brackets as necessary
            Dim FormattedCol As String = Col
            If FormattedCol.StartsWith("[") = False Then
                FormattedCol = "[" & FormattedCol
            End If
            If FormattedCol.EndsWith("]") = False Then
                FormattedCol = FormattedCol & "]"
            End If
            Cols.Append(FormattedCol)
        Next
        If Not DestinationIndex Is Nothing Then
            ' DROP_EXISTING is added whenever a destination index exists, except when that index
            ' is clustered and this one is nonclustered.
            If Not (DestinationIndex.Clustered And Me.NonClustered) Then
                Opt.Append("DROP_EXISTING")
            End If
        End If

        'Build up the command
        Sql = "CREATE " & IIf(Me.Unique, "UNIQUE ", "").ToString & IIf(Me.Clustered, "CLUSTERED ", "").ToString & IIf(Me.NonClustered, "NONCLUSTERED ", "").ToString & "INDEX " & Name & " ON " & Table & " (" & Cols.ToString() & ")"
        If Me.IgnoreDuplicateKeys Then
            Opt.Append("IGNORE_DUP_KEY")
        End If
        If Opt.Length > 0 Then
            Sql &= " WITH " & Opt.ToString
        End If

        'Return the generated Sql command
        Return Sql

    End Function

#End Region

End Class
End Namespace
