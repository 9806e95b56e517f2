''' <summary>
''' Holds one saved command line (target file, arguments, display names, description, default flag
''' and last-access time) and nests a comparer that sorts such entries by that time; Settings only
''' numbers the keys of two stored settings.
''' </summary>
Public Class CommandLine
    Public Class CommandLineComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim C1 As CommandLine = CType(x, CommandLine)
            Dim C2 As CommandLine = CType(y, CommandLine)
            ' Ascending order, so an entry accessed earlier sorts first; an argument that is not a
            ' CommandLine fails the cast.
            Return C1.WhenLastAccessed.CompareTo(C2.WhenLastAccessed)
        End Function
    End Class
    Public DefaultCommandLine As Boolean = False
    Public FilePath As String = ""
    Public CommandLineArgs As String = ""
    Public FriendlyName As String = ""
    Public WhenLastAccessed As Date
    Public ApplicationName As String = ""
    Public Description As String = ""

End Class

Public NotInheritable Class Settings
    Public Enum Keys
        WhenLastUpdateChecked = 0
        SqlScriptFileName = 1
    End Enum
End Class
