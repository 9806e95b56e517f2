' Holds a stored procedure's name, text and length in members inherited from BaseTextBasedObject.
Namespace DBInspector.DBEntities
Public Class StoredProcedure
    Inherits BaseTextBasedObject

    Public Sub New(ByVal Name As String, ByVal Content As String, ByVal Length As Long)
        Me.Content = Content
        Me.Name = Name
        Me.Length = Length
    End Sub

End Class
End Namespace
