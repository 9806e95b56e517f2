Namespace Rules.Ignore
''' <summary>
''' This panel has no inputs. InitializeComponent only creates the component container.
''' </summary>
Public Class SettingsControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
End Namespace
