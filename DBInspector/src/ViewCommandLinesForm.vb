' Shows the shared CommandLines collection in a ListView and lets the user add, edit and delete
' entries. On load, each CommandLine becomes an item whose Tag holds the object itself, and the
' button states are then set. Edits go through EditCommandLineForm. After any accepted edit or any
' deletion, SaveCommands rebuilds CommandLines from the item Tags in list order and HasChanged is
' raised for whoever opened the form.
#Region " Imports "

Imports System.IO

#End Region

Public Class ViewCommandLinesForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


#Region " Form handlers "

    Private Sub ViewCommandLinesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BindCommandLines()
        ' Called directly so Edit and Delete start disabled, because nothing is selected yet.
        LstCommandLines_SelectedIndexChanged(Nothing, Nothing)
    End Sub

#End Region

#Region " Public "

    ''' <summary>
    ''' Set True after any accepted edit or deletion and never reset here, so the caller can read it
    ''' after the form closes.
    ''' </summary>
    Public HasChanged As Boolean = False

#End Region

#Region " Control handlers "

    Private Sub BindCommandLines()
        For Each cmd As CommandLine In CommandLines
            Dim itmCmd As New ListViewItem(cmd.FriendlyName)
            itmCmd.Tag = cmd
            LstCommandLines.Items.Add(itmCmd)
        Next
    End Sub

#End Region

#Region " Controls handlers "

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

#End Region


#Region " Third Party "

    Private Sub LstCommandLines_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstCommandLines.SelectedIndexChanged
        BtnEdit.Enabled = (LstCommandLines.SelectedItems.Count = 1)
        BtnDelete.Enabled = (LstCommandLines.SelectedItems.Count = 1)
    End Sub

    ''' <summary>
    ''' A Nothing Cmd means a new entry. With OverwriteExisting, the first selected item is
    ''' replaced, so callers must ensure one item is selected.
    ''' </summary>
    Private Sub EditCommand(ByVal Cmd As CommandLine, ByVal OverwriteExisting As Boolean)
        Dim frmEdit As EditCommandLineForm = Nothing
        Try
            frmEdit = New EditCommandLineForm(Cmd)
            frmEdit.ShowDialog()
            ' If the dialog was not accepted, nothing changes, and Finally still disposes the
            ' form.
            If Not frmEdit.CommandAdded Then Exit Sub
            HasChanged = True
            If OverwriteExisting Then
                LstCommandLines.SelectedItems(0).Text = frmEdit.CommandToEdit.FriendlyName
                LstCommandLines.SelectedItems(0).Tag = frmEdit.CommandToEdit
            Else
                Dim itm As New ListViewItem(frmEdit.CommandToEdit.FriendlyName)
                itm.Tag = frmEdit.CommandToEdit
                LstCommandLines.Items.Add(itm)
            End If
            SaveCommands()
        Catch ex As Exception
            MsgBox("There was a problem editing your rule (" & ex.Message & ")", MsgBoxStyle.OkOnly, "Database Inspector")
        Finally
            If frmEdit IsNot Nothing Then frmEdit.Dispose()
        End Try
    End Sub

    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        ' Once the list holds MaximumCommandLines items, new entries are refused and only a
        ' message is shown.
        If LstCommandLines.Items.Count >= MaximumCommandLines Then
            MsgBox("Please upgrade to the Professional version to integrate with an unlimited number of third party applications", MsgBoxStyle.OkOnly, "Third Party Integration")
        Else
            EditCommand(Nothing, False)
        End If
    End Sub

    Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEdit.Click, LstCommandLines.DoubleClick
        If LstCommandLines.SelectedItems.Count <> 1 Then Exit Sub
        EditCommand(DirectCast(LstCommandLines.SelectedItems(0).Tag, CommandLine), True)
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If LstCommandLines.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox("Are you certain you wish to delete this item?", MsgBoxStyle.YesNo, "Third Party Integration") = MsgBoxResult.No Then Exit Sub
        For Each itm As ListViewItem In LstCommandLines.SelectedItems
            Try
                ' Removes the entry's file named FriendlyName plus ".bbs". Errors are swallowed so
                ' the list item is still removed.
                Dim fl As New FileInfo(Path.Combine(PathToCommandLines.FullName, CType(itm.Tag, CommandLine).FriendlyName) & ".bbs")
                If fl.Exists Then fl.Delete()
            Catch ex As Exception
            End Try
            LstCommandLines.Items.Remove(itm)
        Next
        HasChanged = True
        SaveCommands()
    End Sub

    Private Sub SaveCommands()
        ' Clearing first and re-adding every Tag makes the shared collection mirror the list
        ' exactly, including removals.
        CommandLines.Clear()
        For Each itm As ListViewItem In LstCommandLines.Items
            CommandLines.Add(itm.Tag)
        Next
    End Sub

#End Region

End Class
