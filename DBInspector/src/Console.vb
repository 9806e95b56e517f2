' Compares two Access databases and offers the resulting SQL for running against the second one.
' Load opens both files, builds an Inspector for each, compares them and lists each SqlCommand
' from the second inspector's PendingSql, keeping the command in the item's Tag. Selecting an item
' previews it, while double-clicking or Alt+X runs its statements on DB2. DB1 and DB2 are shared
' between handlers, so running an item needs a prior Load, and each handler opens and closes
' connections itself.
Imports SydaRa.DB
Imports DBInspector.DBEntities

Public Class Console

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Replaced on every Load; DB2 is kept afterwards as the target for running selected items.
    ''' </summary>
    Dim DB1 As BaseDatabase
    Dim DB2 As BaseDatabase

    Private Sub Console_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Trace.WriteLine("Initialising")
        ' Neither handler reads its arguments, so calling them with Nothing makes the labels and
        ' workgroup fields match the radio buttons' starting states.
        RadSource_CheckedChanged(Nothing, Nothing)
        RadDest_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub BtnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoad.Click
        ' Both sides are always built as MSAccess, whatever the radio buttons show, from the path
        ' and workgroup text plus two empty strings.
        DB1 = New MSAccess(TxtFile1.Text, TxtWorkGroup1.Text, "", "")
        DB2 = New MSAccess(TxtFile2.Text, TxtWorkgroup2.Text, "", "")
        Try
            TxtTrace.Text = ""
            DB1.OpenConnection()
            DB2.OpenConnection()
            Trace.WriteLine("Inspecting " & IO.Path.GetFileName(TxtFile1.Text))
            Dim inspector1 As New Inspector(DBInspector.DBEntities.DBProviders.MSAccess)
            inspector1.Load(DB1)

            Trace.WriteLine("Inspecting " & IO.Path.GetFileName(TxtFile2.Text))
            Dim inspector2 As New Inspector(DBInspector.DBEntities.DBProviders.MSAccess)
            inspector2.Load(DB2)

            ' Compare is called on the first inspector, but the listed commands come from
            ' inspector2.PendingSql, so they are meant for the second database.
            inspector1.Compare(inspector2)
            LstResults.Clear()
            Dim sql As SqlCommand
            For Each sql In inspector2.PendingSql
                Dim item As New ListViewItem()
                item.Text = sql.Description
                item.Tag = sql
                LstResults.Items.Add(item)
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' Both connections are closed even when loading fails, so RunSelectedItem reopens DB2
            ' itself.
            DB1.CloseConnection()
            DB2.CloseConnection()
        End Try
    End Sub

    Private Sub RadDest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadDestMSSql.CheckedChanged
        If RadDestMSSql.Checked Then
            LblDestDesc.Text = "Connection string"
            LblWorkgroup2.Enabled = False
            TxtWorkgroup2.Enabled = False
        Else
            LblDestDesc.Text = "File path"
            LblWorkgroup2.Enabled = True
            TxtWorkgroup2.Enabled = True
        End If
    End Sub

    Private Sub RadSource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadSourceMSAccess.CheckedChanged
        If RadSourceMSSql.Checked Then
            LblSourceDesc.Text = "Connection string"
            LblWorkgroup1.Enabled = False
            TxtWorkGroup1.Enabled = False
        Else
            LblSourceDesc.Text = "File path"
            LblWorkgroup1.Enabled = True
            TxtWorkGroup1.Enabled = True
        End If
    End Sub

    Private Sub RunSelectedItem()
        ' Zero or several selected items do nothing.
        If LstResults.SelectedItems.Count <> 1 Then
            Exit Sub
        End If
        Try
            DB2.OpenConnection()
            Dim sql As SqlCommand = DirectCast(LstResults.SelectedItems.Item(0).Tag, SqlCommand)
            ' Statements run in list order, each traced before it runs; the first failure skips
            ' the rest and shows its message, and this method does not undo those already run.
            For Each txt As String In sql.SQL
                Trace.WriteLine(txt)
                DB2.RunSQL(txt)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            DB2.CloseConnection()
        End Try
    End Sub

    Private Sub LstResults_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LstResults.KeyDown
        ' Comparison binds tighter than And, so this tests Alt together with KeyCode equal to X.
        If e.Alt And e.KeyCode = Keys.X Then
            RunSelectedItem()
        End If
    End Sub

    Private Sub LstResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstResults.DoubleClick
        RunSelectedItem()
    End Sub

    Private Sub LstResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstResults.SelectedIndexChanged
        If LstResults.SelectedItems.Count <> 1 Then
            TxtPreview.Text = "Select an item to preview, double click to run"
            Exit Sub
        End If
        Dim Sql As SqlCommand = DirectCast(LstResults.SelectedItems.Item(0).Tag, SqlCommand)
        TxtPreview.Clear()
        ' Putting the caret past the end makes the following colour and font apply to the text
        ' assigned to SelectedText, which is appended: the description in bold dark gray, then the
        ' statements in regular black.
        TxtPreview.SelectionStart = TxtPreview.TextLength + 1
        TxtPreview.SelectionColor = Color.DarkGray
        TxtPreview.SelectionFont = New Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TxtPreview.SelectedText = Sql.Description & ControlChars.CrLf & ControlChars.CrLf
        ' The description already ends with two line breaks, so with these two it is followed by
        ' four before the statements, which are appended one after another.
        Dim str As New SydaRa.Text.StringBuilder(ControlChars.CrLf & ControlChars.CrLf, 100)
        For Each item As String In Sql.SQL
            str.Append(item)
        Next
        TxtPreview.SelectionStart = TxtPreview.TextLength + 1
        TxtPreview.SelectionColor = Color.Black
        TxtPreview.SelectionFont = New Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        TxtPreview.SelectedText = str.ToString
    End Sub

End Class
