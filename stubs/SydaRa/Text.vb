' Stand-in for the maker's shared library (not part of this program): SydaRa.Text.StringBuilder.
Namespace SydaRa.Text

    ''' <summary>
    ''' Joins the appended strings with a separator; with SkipEmpty, empty strings are left out.
    ''' </summary>
    Public Class StringBuilder
        Private ReadOnly Builder As System.Text.StringBuilder
        Private ReadOnly Separator As String
        Private ReadOnly SkipEmpty As Boolean

        Public Sub New(ByVal Separator As String, ByVal Capacity As Integer, Optional ByVal SkipEmpty As Boolean = False)
            Builder = New System.Text.StringBuilder(Capacity)
            Me.Separator = If(Separator, "")
            Me.SkipEmpty = SkipEmpty
        End Sub

        Public Sub Append(ByVal Value As String)
            If SkipEmpty AndAlso String.IsNullOrEmpty(Value) Then Exit Sub
            If Builder.Length > 0 Then Builder.Append(Separator)
            Builder.Append(Value)
        End Sub

        Public ReadOnly Property Length() As Integer
            Get
                Return Builder.Length
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Builder.ToString()
        End Function
    End Class

End Namespace
