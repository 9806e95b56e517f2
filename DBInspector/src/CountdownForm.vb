''' <summary>
''' Registration reminder shown to unregistered users before SQL is run. The Continue button
''' stays disabled, and the window cannot be closed, until the countdown reaches zero.
''' </summary>
Public Class CountdownForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The timer is created inside this container, so disposing the form also releases the timer.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents LblMessage As System.Windows.Forms.Label
    Friend WithEvents LblCountdown As System.Windows.Forms.Label
    Friend WithEvents BtnContinue As System.Windows.Forms.Button
    Friend WithEvents TmrCountdown As System.Windows.Forms.Timer

    ''' <summary>
    ''' Seconds left before the user may continue.
    ''' </summary>
    Private SecondsRemaining As Integer = 5

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' This must run after InitializeComponent so the label exists; the first text shown reads
        ' "Please wait 5 seconds..." before any tick.
        ShowSecondsRemaining()
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LblMessage = New System.Windows.Forms.Label
        Me.LblCountdown = New System.Windows.Forms.Label
        Me.BtnContinue = New System.Windows.Forms.Button
        Me.TmrCountdown = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()

        Me.LblMessage.Location = New System.Drawing.Point(12, 12)
        Me.LblMessage.Size = New System.Drawing.Size(396, 64)
        Me.LblMessage.Name = "LblMessage"
        Me.LblMessage.Text = "You are using the free, unregistered version of the Very Simple Database Inspector." & vbCrLf & vbCrLf & _
            "If you find it useful, please consider registering it (Help / Register)."

        Me.LblCountdown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LblCountdown.Location = New System.Drawing.Point(12, 84)
        Me.LblCountdown.Size = New System.Drawing.Size(300, 23)
        Me.LblCountdown.Name = "LblCountdown"

        Me.BtnContinue.Enabled = False
        Me.BtnContinue.Location = New System.Drawing.Point(323, 84)
        Me.BtnContinue.Size = New System.Drawing.Size(85, 23)
        Me.BtnContinue.Name = "BtnContinue"
        Me.BtnContinue.TabIndex = 0
        Me.BtnContinue.Text = "Continue"

        Me.TmrCountdown.Interval = 1000

        Me.AcceptButton = Me.BtnContinue
        Me.ClientSize = New System.Drawing.Size(420, 120)
        Me.Controls.Add(Me.LblMessage)
        Me.Controls.Add(Me.LblCountdown)
        Me.Controls.Add(Me.BtnContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "CountdownForm"
        Me.Text = "Very Simple Database Inspector"
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub ShowSecondsRemaining()
        If SecondsRemaining > 0 Then
            ' Only a count of exactly 1 drops the plural, so 2 gives "seconds" and 1 gives
            ' "second".
            LblCountdown.Text = "Please wait " & SecondsRemaining & " second" & If(SecondsRemaining = 1, "", "s") & "..."
        Else
            LblCountdown.Text = "Thank you. You may now continue."
        End If
    End Sub

    Private Sub CountdownForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The count starts only once the dialog is visible, with one tick per second from the 1000
        ' ms interval.
        TmrCountdown.Start()
    End Sub

    Private Sub TmrCountdown_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrCountdown.Tick
        ' Starting from 5, the fifth tick brings the count to 0, which stops the timer and enables
        ' Continue.
        If SecondsRemaining > 0 Then SecondsRemaining -= 1
        ShowSecondsRemaining()
        If SecondsRemaining <= 0 Then
            TmrCountdown.Stop()
            BtnContinue.Enabled = True
            BtnContinue.Focus()
        End If
    End Sub

    Private Sub BtnContinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnContinue.Click
        Me.Close()
    End Sub

    Private Sub CountdownForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing is refused until the countdown ends, except when Windows itself is shutting down.
        If SecondsRemaining > 0 AndAlso e.CloseReason <> System.Windows.Forms.CloseReason.WindowsShutDown AndAlso e.CloseReason <> System.Windows.Forms.CloseReason.TaskManagerClosing Then
            ' Cancelling keeps the dialog open; closing from Task Manager is let through as well.
            e.Cancel = True
        End If
    End Sub

End Class
