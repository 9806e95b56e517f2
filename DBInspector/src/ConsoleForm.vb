' Form state here mirrors engine state held in [Global], so the form keeps no copy of the current
' profile or of whether SQL is loaded. CurrentProfile reads the engine's profile, and assigning it
' updates the IsCurrent flags across [Global].Profiles before handing the profile to the engine.
' IsRunning switches the form between idle and running: it swaps the Start and Stop buttons, locks
' the option tabs and drives the working indicator, and leaving the running state asks the engine
' to abort. Dispose releases the designer components and then the shared engine.
Imports System.ComponentModel
Imports SydaRa.Forms
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector
Imports Microsoft.Win32
Imports SydaRa.IO

Partial Public Class ConsoleForm
    Inherits System.Windows.Forms.Form

    Private HasShownRegistrationPrompt As Boolean = False

    ''' <summary>
    ''' Backing store for DefaultCommandLine; assign through the property so the toolbar caption
    ''' follows the value.
    ''' </summary>
    Private _DefaultCommandLine As CommandLine
    ''' <summary>
    ''' The setter always stores the value but copies FriendlyName to BtnCommandLine only when it is
    ''' not Nothing, so assigning Nothing clears the field while the button keeps its previous
    ''' caption.
    ''' </summary>
    Private Property DefaultCommandLine() As CommandLine
        Get
            Return _DefaultCommandLine
        End Get
        Set(ByVal Value As CommandLine)
            _DefaultCommandLine = Value
            If _DefaultCommandLine IsNot Nothing Then
                BtnCommandLine.Text = _DefaultCommandLine.FriendlyName
            End If
        End Set
    End Property

    ''' <summary>
    ''' There is no backing field: the engine is the single source of truth, so this getter and any
    ''' other reader of [Global].Engine.CurrentProfile agree.
    ''' </summary>
    Private Property CurrentProfile() As Profile
        Get
            Return [Global].Engine.CurrentProfile
        End Get
        Set(ByVal Value As Profile)
            ' Every listed profile is cleared first, so at most the assigned profile ends up
            ' flagged; if Value is not in [Global].Profiles, none of them is flagged.
            For Each p As Profile In [Global].Profiles
                p.IsCurrent = False
            Next
            ' Assigning Nothing leaves every profile cleared but does not touch the engine, which
            ' keeps its previous CurrentProfile.
            If Value IsNot Nothing Then
                Value.IsCurrent = True
                [Global].Engine.CurrentProfile = Value
            End If
        End Set
    End Property

    Private ReadOnly Property SqlIsLoaded() As Boolean
        Get
            Return [Global].Engine.SqlIsLoaded
        End Get
    End Property

    ''' <summary>
    ''' KeyPreview makes the form receive key events before the focused control, so form-level key
    ''' handling works whichever child has focus.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' Backing store for IsRunning; write it only through the property so the buttons, tabs and
    ''' indicator stay in step with it.
    ''' </summary>
    Private _IsRunning As Boolean = False

    ''' <summary>
    ''' The setter runs all of its steps on every assignment, so setting the same value twice
    ''' repeats them; in particular each False assignment calls RequestAbort again.
    ''' </summary>
    Private Property IsRunning() As Boolean
        Get
            Return _IsRunning
        End Get
        Set(ByVal Value As Boolean)
            _IsRunning = Value

            If _IsRunning Then

                ' BringToFront raises BtnStop above BtnStart in z-order, and the idle branch
                ' reverses this.
                Me.BtnStop.BringToFront()
                ' Disabling TabOptions stops the user from changing settings while the engine
                ' runs.
                Me.TabOptions.Enabled = False
                Me.SystemWorking1.Visible = True
                Me.SystemWorking1.Text = "Running..."
                Me.SystemWorking1.StartWorking()

            Else

                ' The indicator is stopped before it is hidden, the reverse of the running
                ' branch's show-then-start order.
                Me.SystemWorking1.StopWorking()
                Me.SystemWorking1.Visible = False
                Me.BtnStart.BringToFront()
                Me.TabOptions.Enabled = True
                ' The null check lets IsRunning be set False before an engine exists; RequestAbort
                ' is also called when a run has already ended, not only when the user stops it.
                If [Global].Engine IsNot Nothing Then
                    [Global].Engine.RequestAbort()
                End If

            End If
            ' DoEvents pumps the message queue so the button, tab and indicator changes paint at
            ' once even if the caller then keeps the UI thread busy; queued input such as clicks
            ' can also be handled re-entrantly at this point.
            Application.DoEvents()
        End Set

    End Property

    ''' <summary>
    ''' Cleanup runs only on an explicit dispose (disposing True); a finalizer call skips straight
    ''' to the base class.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            ' The engine lives in [Global] rather than on the form, so disposing this form shuts
            ' down the engine for the whole application. The empty Catch swallows any failure,
            ' including a missing engine, so MyBase.Dispose is still reached.
            Try
                [Global].Engine.Dispose()
            Catch ex As Exception

            End Try
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Container for the designer-created components; Dispose releases it when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TxtPreview As System.Windows.Forms.RichTextBox
    Friend WithEvents LstResults As SydaRa.Forms.Controls.ListView

    Friend WithEvents BtnCommandLine As System.Windows.Forms.ToolBarButton

    Friend WithEvents BtnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents BtnOpenSettings As System.Windows.Forms.Button
    Friend WithEvents BtnDeleteSettings As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LblProfileName As System.Windows.Forms.Label
    Friend WithEvents CMPreviousSynchs As System.Windows.Forms.ContextMenu
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel


    ''' <summary>
    ''' Source and Destination are two DBSettings editors, one for each side of the comparison.
    ''' </summary>
    Friend WithEvents Source As DBSettings
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtProfileName As System.Windows.Forms.TextBox
    Friend WithEvents Destination As DBSettings

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu


    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

    Friend WithEvents MMNewProfile As System.Windows.Forms.MenuItem

    Friend WithEvents MMSaveProfile As System.Windows.Forms.MenuItem

    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem

    Friend WithEvents MMDeleteProfile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem

    Friend WithEvents MMExit As System.Windows.Forms.MenuItem

    Friend WithEvents ViewMappingsControl1 As ViewMappingsControl
    Friend WithEvents DrpProfileType As System.Windows.Forms.ComboBox
    Friend WithEvents PBFilterResults As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CMFilterResults As System.Windows.Forms.ContextMenu
    Friend WithEvents MIShowAll As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowTables As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowViews As System.Windows.Forms.MenuItem
    Friend WithEvents GBResults As System.Windows.Forms.GroupBox
    Friend WithEvents MIShowSps As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowFunctions As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowIndexes As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowPrimaryKeys As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowTriggers As System.Windows.Forms.MenuItem
    Friend WithEvents MIRunSql As System.Windows.Forms.MenuItem
    Friend WithEvents MIShowIgnored As System.Windows.Forms.MenuItem
    Friend WithEvents MIApplyRule As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents BtnRunSql2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnEditSql2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MIEditSql As System.Windows.Forms.MenuItem
    Friend WithEvents ILSqlTypes As System.Windows.Forms.ImageList
    Friend WithEvents ILToolbar As System.Windows.Forms.ImageList
    Friend WithEvents CMCurrentSQL As System.Windows.Forms.ContextMenu
    Friend WithEvents BtnSpacer1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnSpacer2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MIRulesWizard As System.Windows.Forms.MenuItem
    Friend WithEvents MIEditCommandLines As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' TPSource, TPDestination and TPDifference are result pages of TabResults, alongside
    ''' LstResults and the per-side lists LstSource and LstDestination.
    ''' </summary>
    Friend WithEvents TPDifference As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TPDestination As Crownwood.Magic.Controls.TabPage
    Friend WithEvents LstSource As SydaRa.Forms.Controls.ListView
    Friend WithEvents LstDestination As SydaRa.Forms.Controls.ListView
    Friend WithEvents TxtSearchSource As System.Windows.Forms.TextBox
    Friend WithEvents MMAbout As System.Windows.Forms.MenuItem
    Friend WithEvents BtnSearchSource As System.Windows.Forms.Button
    Friend WithEvents BtnSearchDestination As System.Windows.Forms.Button
    Friend WithEvents TxtSearchDestination As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TPSource As Crownwood.Magic.Controls.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MISearchDatabase As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents SystemWorking1 As SydaRa.Forms.SystemWorking
    Friend WithEvents TPConnection As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TPMappingTables As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TPRules As Crownwood.Magic.Controls.TabPage
    Friend WithEvents MMRegister As System.Windows.Forms.MenuItem
    Friend WithEvents ViewRulesControl1 As ViewRulesControl
    Friend WithEvents LblMappingsMsg As System.Windows.Forms.Label
    Friend WithEvents BtnLoadMappings As System.Windows.Forms.LinkLabel
    Friend WithEvents MIShowMirroredData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MMCheckForUpdates As System.Windows.Forms.MenuItem
    Friend WithEvents BtnCheckForUpdates As System.Windows.Forms.Button
    Friend WithEvents BtnScriptSql As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnSpacer3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TxtTrace As SydaRa.IO.Trace.TraceTextBox
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MISelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MIScriptSql As System.Windows.Forms.MenuItem
    Friend WithEvents MIMappings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' BtnStop and BtnStart are toggled by IsRunning through their z-order rather than by their
    ''' Visible property.
    ''' </summary>
    Friend WithEvents BtnStop As System.Windows.Forms.Button
    Friend WithEvents TabResults As Crownwood.Magic.Controls.TabControl
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents MMOpenProfile As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' TabOptions holds the connection, mapping, rule and command-line pages, and IsRunning
    ''' disables it during a run.
    ''' </summary>
    Friend WithEvents TabOptions As Crownwood.Magic.Controls.TabControl
    Friend WithEvents TPCommandLine As Crownwood.Magic.Controls.TabPage
    Friend WithEvents TxtCommandLineInfo As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnCreateCommandLine As System.Windows.Forms.LinkLabel
    Friend WithEvents MIBreakIgnored As System.Windows.Forms.MenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader

#End Region

End Class
