' Stand-in for the maker's UI library (not part of this program): SydaRa.Forms.Settings.
Namespace SydaRa.Forms

    ''' <summary>
    ''' Per-user application settings, kept as strings in the registry under
    ''' Software\SydaRa\(entry assembly name). Keys are named by Key.ToString().
    ''' </summary>
    Public Class Settings
        Private ReadOnly Store As SydaRa.RegistryEditor

        Public Sub New()
            Dim Entry As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            Dim Name As String = "Application"
            If Entry IsNot Nothing Then Name = Entry.GetName().Name
            Store = New SydaRa.RegistryEditor(Name)
        End Sub

        Public Function GetSetting(ByVal Key As Object, ByVal DefaultValue As Object) As Object
            Dim V As String = Store.ReadValue(Key.ToString())
            If V Is Nothing Then Return DefaultValue
            Return V
        End Function

        Public Sub SetSetting(ByVal Key As Object, ByVal Value As Object)
            Store.SetKey(Key.ToString(), Convert.ToString(Value))
        End Sub
    End Class

End Namespace
