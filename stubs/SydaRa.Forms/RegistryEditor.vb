' Stand-in for the maker's UI library (not part of this program): SydaRa.RegistryEditor.
Namespace SydaRa

    ''' <summary>
    ''' Reads and writes string values for the current user under Software\SydaRa\Name.
    ''' </summary>
    Public Class RegistryEditor
        Private ReadOnly KeyPath As String

        Public Sub New(ByVal Name As String)
            KeyPath = "Software\SydaRa\" & Name
        End Sub

        ''' <summary>The stored value, or "" when there is none.</summary>
        Public Function GetKey(ByVal KeyName As String) As String
            Return If(ReadValue(KeyName), "")
        End Function

        Public Sub SetKey(ByVal KeyName As String, ByVal Value As String)
            Using K As RegistryKey = Registry.CurrentUser.CreateSubKey(KeyPath)
                K.SetValue(KeyName, If(Value, ""))
                K.Flush()
            End Using
        End Sub

        ''' <summary>The stored value, or Nothing when there is none.</summary>
        Friend Function ReadValue(ByVal KeyName As String) As String
            Using K As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyPath)
                If K Is Nothing Then Return Nothing
                Dim V As Object = K.GetValue(KeyName)
                If V Is Nothing Then Return Nothing
                Return V.ToString()
            End Using
        End Function
    End Class

End Namespace
