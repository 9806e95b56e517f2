' Stand-in for the maker's UI library (not part of this program): SydaRa.Forms.Controls.ListView.
Namespace SydaRa.Forms.Controls

    ''' <summary>
    ''' A ListView that sorts by the clicked column, as text or as integers; a second click on the
    ''' same column reverses the order.
    ''' </summary>
    Public Class ListView
        Inherits System.Windows.Forms.ListView

        Public Enum ColumnType
            Text
            [Integer]
        End Enum

        Private ReadOnly Types As New Hashtable()
        Private SortColumn As Integer = -1
        Private Descending As Boolean

        Public Property ColumnTypes(ByVal Index As Integer) As ColumnType
            Get
                If Types.ContainsKey(Index) Then Return CType(Types(Index), ColumnType)
                Return ColumnType.Text
            End Get
            Set(ByVal Value As ColumnType)
                Types(Index) = Value
            End Set
        End Property

        Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
            MyBase.OnColumnClick(e)
            If e.Column = SortColumn Then
                Descending = Not Descending
            Else
                SortColumn = e.Column
                Descending = False
            End If
            ListViewItemSorter = New ItemSorter(SortColumn, ColumnTypes(SortColumn), Descending)
            Sort()
        End Sub

        Private Class ItemSorter
            Implements IComparer

            Private ReadOnly Column As Integer
            Private ReadOnly Type As ColumnType
            Private ReadOnly Descending As Boolean

            Public Sub New(ByVal Column As Integer, ByVal Type As ColumnType, ByVal Descending As Boolean)
                Me.Column = Column
                Me.Type = Type
                Me.Descending = Descending
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Dim A As String = CellText(x), B As String = CellText(y)
                Dim Result As Integer
                If Type = ColumnType.Integer Then
                    Result = ToNumber(A).CompareTo(ToNumber(B))
                Else
                    Result = String.Compare(A, B, StringComparison.CurrentCultureIgnoreCase)
                End If
                If Descending Then Result = -Result
                Return Result
            End Function

            Private Function CellText(ByVal Item As Object) As String
                Dim I As ListViewItem = CType(Item, ListViewItem)
                If Column < I.SubItems.Count Then Return I.SubItems(Column).Text
                Return ""
            End Function

            ''' <summary>The cell as a number; text that is not a number sorts first.</summary>
            Private Shared Function ToNumber(ByVal S As String) As Long
                Dim N As Long
                If Long.TryParse(S.Trim(), N) Then Return N
                Return Long.MinValue
            End Function
        End Class
    End Class

End Namespace
