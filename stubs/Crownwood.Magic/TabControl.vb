' Stand-in for the third-party tab control library (not part of this program): Crownwood.Magic.Controls.TabControl and TabPage.
Namespace Crownwood.Magic.Controls

    ''' <summary>The Windows Forms tab control, with a SelectionChanged event.</summary>
    Public Class TabControl
        Inherits System.Windows.Forms.TabControl

        Public Event SelectionChanged As System.EventHandler

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectionChanged(Me, e)
        End Sub
    End Class

    ''' <summary>The Windows Forms tab page.</summary>
    Public Class TabPage
        Inherits System.Windows.Forms.TabPage

        Public Sub New()
        End Sub

        Public Sub New(ByVal Title As String)
            MyBase.New(Title)
        End Sub
    End Class

End Namespace
