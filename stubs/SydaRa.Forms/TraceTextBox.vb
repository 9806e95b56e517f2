' Stand-in for the maker's UI library (not part of this program): SydaRa.IO.Trace.TraceTextBox.
Namespace SydaRa.IO.Trace

    ''' <summary>
    ''' A RichTextBox that shows everything written to System.Diagnostics.Trace; messages with the
    ''' category "error" are red. Writes from other threads are passed to the UI thread.
    ''' </summary>
    Public Class TraceTextBox
        Inherits RichTextBox

        Private ReadOnly Listener As BoxListener

        Public Sub New()
            Listener = New BoxListener(Me)
            System.Diagnostics.Trace.Listeners.Add(Listener)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then System.Diagnostics.Trace.Listeners.Remove(Listener)
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>Adds text from any thread; ignored before the handle exists or after disposal.</summary>
        Private Sub Post(ByVal Message As String, ByVal Category As String)
            If IsDisposed OrElse Disposing OrElse Not IsHandleCreated Then Return
            Try
                If InvokeRequired Then
                    BeginInvoke(New Action(Of String, String)(AddressOf Add), Message, Category)
                Else
                    Add(Message, Category)
                End If
            Catch ex As InvalidOperationException
                ' The handle went away meanwhile.
            End Try
        End Sub

        Private Sub Add(ByVal Message As String, ByVal Category As String)
            If IsDisposed Then Return
            SelectionStart = TextLength
            SelectionLength = 0
            SelectionColor = If(String.Equals(Category, "error", StringComparison.OrdinalIgnoreCase), Color.Red, Color.Black)
            SelectedText = Message
            ScrollToCaret()
        End Sub

        Private Class BoxListener
            Inherits System.Diagnostics.TraceListener

            Private ReadOnly Box As TraceTextBox

            Public Sub New(ByVal Box As TraceTextBox)
                MyBase.New("TraceTextBox")
                Me.Box = Box
            End Sub

            Public Overrides Sub Write(ByVal Message As String)
                Box.Post(Message, Nothing)
            End Sub

            Public Overrides Sub WriteLine(ByVal Message As String)
                Box.Post(Message & Environment.NewLine, Nothing)
            End Sub

            Public Overrides Sub WriteLine(ByVal Message As String, ByVal Category As String)
                Box.Post(Message & Environment.NewLine, Category)
            End Sub
        End Class
    End Class

End Namespace
