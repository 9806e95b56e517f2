' Stand-in for the maker's UI library (not part of this program): SydaRa.Forms.SystemWorking.
Namespace SydaRa.Forms

    ''' <summary>
    ''' Busy indicator: shows its Text followed by a row of boxes; while working, a lit box moves along.
    ''' </summary>
    Public Class SystemWorking
        Inherits UserControl

        Private Const Boxes As Integer = 5
        Private WithEvents Tmr As New Timer()
        Private Lit As Integer = -1

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            Tmr.Interval = 200
            Size = New Size(200, 24)
        End Sub

        <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
                Invalidate()
            End Set
        End Property

        Public Sub StartWorking()
            Lit = 0
            Tmr.Start()
            Invalidate()
        End Sub

        Public Sub StopWorking()
            Tmr.Stop()
            Lit = -1
            Invalidate()
        End Sub

        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            Lit = (Lit + 1) Mod Boxes
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim TextSize As Size = TextRenderer.MeasureText(e.Graphics, Text, Font)
            Dim Y As Integer = (Height - TextSize.Height) \ 2
            TextRenderer.DrawText(e.Graphics, Text, Font, New Point(2, Y), ForeColor)
            Dim Box As Integer = Math.Max(4, Math.Min(10, Height - 8))
            Dim X As Integer = TextSize.Width + 8
            For i As Integer = 0 To Boxes - 1
                Dim R As New Rectangle(X + i * (Box + 3), (Height - Box) \ 2, Box, Box)
                If i = Lit Then e.Graphics.FillRectangle(SystemBrushes.Highlight, R)
                e.Graphics.DrawRectangle(SystemPens.ControlDark, R)
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Tmr.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
