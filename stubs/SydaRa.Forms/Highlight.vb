' Stand-in for the maker's UI library (not part of this program): SydaRa.Forms.Highlight.
Namespace SydaRa.Forms

    ''' <summary>
    ''' Shows a balloon message beside a control. One balloon per form; a click closes it.
    ''' </summary>
    Public Class Highlight

        Public Enum HighlightAlign
            Above
            Below
            Left
            Right
            East
            North
            AlignRight
        End Enum

        Public Shared Sub ShowHighlight(ByVal Frm As Form, ByVal Ctrl As Control, ByVal Align As HighlightAlign, ByVal Message As String, ByVal StayOpen As Boolean)
            If Frm Is Nothing OrElse Frm.IsDisposed Then Return
            For Each Old As Control In Frm.Controls.Find("Highlight", False)
                Old.Dispose()
            Next

            Dim Lbl As New Label()
            Lbl.Name = "Highlight"
            Lbl.Text = Message
            Lbl.Padding = New Padding(4)
            Lbl.BackColor = Color.LightYellow
            Lbl.ForeColor = Color.Black
            Lbl.BorderStyle = BorderStyle.FixedSingle
            Lbl.Cursor = Cursors.Hand
            AddHandler Lbl.Click, Sub(s As Object, e As EventArgs) Lbl.Dispose()

            Dim Target As New Rectangle(0, 0, 0, 0)
            If Ctrl IsNot Nothing Then Target = New Rectangle(OffsetInForm(Frm, Ctrl), Ctrl.Size)
            ' Wrapped at 300 pixels, the whole message sized in (padding and border around it).
            Dim Sz As Size = TextRenderer.MeasureText(Message, Lbl.Font, New Size(300, 0), TextFormatFlags.WordBreak) + New Size(12, 12)
            Lbl.Size = Sz
            Dim Pos As Point
            Select Case Align
                Case HighlightAlign.Above, HighlightAlign.North
                    Pos = New Point(Target.Left, Target.Top - Sz.Height - 4)
                Case HighlightAlign.Below
                    Pos = New Point(Target.Left, Target.Bottom + 4)
                Case HighlightAlign.Left
                    Pos = New Point(Target.Left - Sz.Width - 4, Target.Top)
                Case HighlightAlign.AlignRight
                    Pos = New Point(Target.Right - Sz.Width, Target.Bottom + 4)
                Case Else ' Right, East
                    Pos = New Point(Target.Right + 4, Target.Top)
            End Select
            ' Keep the balloon inside the form's client area where possible.
            Pos.X = Math.Max(0, Math.Min(Pos.X, Frm.ClientSize.Width - Sz.Width))
            Pos.Y = Math.Max(0, Math.Min(Pos.Y, Frm.ClientSize.Height - Sz.Height))
            Lbl.Location = Pos

            Frm.Controls.Add(Lbl)
            Lbl.BringToFront()

            If Not StayOpen Then
                Dim Tmr As New Timer()
                Tmr.Interval = 5000
                AddHandler Tmr.Tick, Sub(s As Object, e As EventArgs) Lbl.Dispose()
                AddHandler Lbl.Disposed, Sub(s As Object, e As EventArgs) Tmr.Dispose()
                Tmr.Start()
            End If
        End Sub

        ''' <summary>The control's top-left corner in the form's client coordinates.</summary>
        Private Shared Function OffsetInForm(ByVal Frm As Form, ByVal Ctrl As Control) As Point
            If Frm.IsHandleCreated AndAlso Ctrl.IsHandleCreated Then
                Return Frm.PointToClient(Ctrl.PointToScreen(Point.Empty))
            End If
            ' Not laid out yet: add up the locations of the parents.
            Dim P As Point = Ctrl.Location
            Dim C As Control = Ctrl.Parent
            While C IsNot Nothing AndAlso C IsNot Frm
                P.Offset(C.Left, C.Top)
                C = C.Parent
            End While
            Return P
        End Function
    End Class

End Namespace
