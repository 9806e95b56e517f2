' Describes one database column as read from a schema: its provider, type, key flag, length,
' nullability, default value and the name of its default constraint. Name and DisplayName share
' one backing field, so setting either changes both. Name and DefaultConstraintName can both
' return the stored text wrapped in square brackets. ColumnComparer orders columns by that shared
' display name.
Namespace DBInspector.DBEntities
<Serializable()> Public Class Column

    Public Sub New(ByVal DBProvider As DBProviders, ByVal Name As String, ByVal ColumnType As ColumnTypes, ByVal PrimaryKey As Boolean, ByVal MaxLength As Long, ByVal AutoIncrement As Boolean, ByVal IsNullable As Boolean, ByVal HasDefault As Boolean, ByVal DefaultValue As String, ByVal DefaultConstraintName As String)
        ' Assigned through the Name property, which stores the value in DisplayName.
        Me.Name() = Name
        Me.SQLColumnType = ColumnType
        Me.PrimaryKey = PrimaryKey
        Me.MaxLength = MaxLength
        Me.AutoIncrement = AutoIncrement
        Me.IsNullable = IsNullable
        Me.DBProvider = DBProvider
        Me.HasDefault = HasDefault
        Me.DefaultValue = DefaultValue
        Me.DefaultConstraintName() = DefaultConstraintName
    End Sub
    ''' <summary>
    ''' Fields not passed here keep their defaults: MaxLength 0, the Boolean flags False and
    ''' DefaultValue an empty string.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal ColumnType As ColumnTypes, ByVal IsPrimaryKey As Boolean)
        Me.Name() = Name
        Me.SQLColumnType = ColumnType
        Me.PrimaryKey = IsPrimaryKey
    End Sub
    Public Sub New()

    End Sub

#Region " Properties "

    ''' <summary>
    ''' No constructor sets Precision or Scale, so both stay -1 unless a caller assigns them.
    ''' </summary>
    Public Precision As Double = -1
    Public Scale As Double = -1
    Public DBProvider As DBProviders
    Public SQLColumnType As ColumnTypes
    Public PrimaryKey As Boolean
    Public MaxLength As Long
    Public AutoIncrement As Boolean
    Public IsNullable As Boolean
    Public HasDefault As Boolean
    Public DefaultValue As String = ""
    Private _DefaultConstraintName As String = ""
    ''' <summary>
    ''' The argument only affects reading; the setter stores the value exactly as given. A bracket
    ''' is added on each side only where it is missing, e.g. "DF_X" reads as "[DF_X]" while "[DF_X]"
    ''' comes back unchanged.
    ''' </summary>
    Public Overloads Property DefaultConstraintName(Optional ByVal IncludeSquareBrackets As Boolean = False) As String
        Get
            Dim RetVal As String = _DefaultConstraintName
            If IncludeSquareBrackets AndAlso Not RetVal.StartsWith("[") Then
                RetVal = "[" & RetVal
            End If
            If IncludeSquareBrackets AndAlso Not RetVal.EndsWith("]") Then
                RetVal = RetVal & "]"
            End If
            Return RetVal
        End Get
        Set(ByVal Value As String)
            _DefaultConstraintName = Value
        End Set
    End Property

    Public Class ColumnComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' Uses a culture-sensitive, case-sensitive comparison of the display names; both
            ' arguments must be Column instances or the cast throws.
            Return [String].Compare(CType(x, Column).DisplayName, CType(y, Column).DisplayName)
        End Function
    End Class

#End Region

#Region " Properties Overridden "

    Private _DisplayName As String
    Public Property DisplayName As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal Value As String)
            _DisplayName = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes DisplayName. With IncludeSquareBrackets, "Id" becomes "[Id]" and "[Id]" is
    ''' left as it is.
    ''' </summary>
    Public Overloads Property Name(Optional ByVal IncludeSquareBrackets As Boolean = False) As String
        Get
            Dim RetVal As String = DisplayName
            If IncludeSquareBrackets Then
                If Not RetVal.StartsWith("[") Then RetVal = "[" & RetVal
                If Not RetVal.EndsWith("]") Then RetVal = RetVal & "]"
            End If
            Return RetVal
        End Get
        Set(ByVal Value As String)
            DisplayName = Value
        End Set
    End Property

#End Region

End Class
End Namespace
