Public Class EditSqlForm

    Public Sub New(ByVal Sql As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        RTBSqlEditor.Text = Sql
    End Sub


#Region " Controls handlers "

    Private Sub BtnOkay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOkay.Click
        ' Only OK sets IsSaved, so Cancel, Escape or closing the window leaves it False.
        IsSaved = True
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

#End Region


#Region " Public "

    Public IsSaved As Boolean = False

#End Region

End Class
