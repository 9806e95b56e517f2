''' <summary>
''' Lists the database's tables in a multi-select list, pre-selects those already in a profile's
''' mapping set, and writes the selection back to that profile. BindTables fills the list from
''' DB.db_GetTables and tags each item with a MappedTable holding the table's name and owner. Save
''' then replaces P.MappingTables with the tags of the selected items, so it depends on BindTables
''' having run first. The reload link only raises ReloadTables, which leaves the host to call
''' BindTables again.
''' </summary>
Public Class ViewMappingsControl


    ''' <summary>
    ''' If Process.Start throws, for example because nothing can open the address, the user gets a
    ''' message box with the site name instead.
    ''' </summary>
    Private Sub BtnDataTransportAgent_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles BtnDataTransportAgent.LinkClicked
        Try
            Process.Start("http://www.contoso.example/datatransportagent")
        Catch ex As Exception
            MsgBox("Visit www.contoso.example for more information", MsgBoxStyle.OKOnly, "Data Transport Agent")
        End Try
    End Sub

    Public Sub BindTables(ByVal DB As SydaRa.DB.BaseDatabase, ByVal P As SydaRa.DB.DBInspector.Profile)
        Try
            Cursor.Current = Cursors.WaitCursor
            LstTables.Items.Clear()

            Dim DT As DataTable = DB.db_GetTables()
            ' The sort is applied to DefaultView, not to the table, so only the loop below, which
            ' walks DefaultView, sees the rows in tablename order.
            DT.DefaultView.Sort = "tablename"

            For Each R As DataRowView In DT.DefaultView
                Dim T As String = SydaRa.Conversion.ToText(R("tablename"))

                Dim M As New SydaRa.DB.DBInspector.Profile.MappedTable
                M.Name = T
                M.Owner = SydaRa.Conversion.ToText(R("ownername"))

                Dim LI As New ListViewItem(T)
                LI.Tag = M

                ' A table is pre-selected only when both name and owner match a profile entry, so
                ' tables with the same name under different owners are selected independently.
                For Each TL As SydaRa.DB.DBInspector.Profile.MappedTable In P.MappingTables
                    If TL.Name = M.Name AndAlso TL.Owner = M.Owner Then
                        LI.Selected = True
                        Exit For
                    End If
                Next
                LstTables.Items.Add(LI)
            Next

        Catch ex As Exception
            MsgBox("The mapping tables could not be bound: " & ex.Message, MsgBoxStyle.OKOnly, "Database Inspector")
        Finally
            ' Runs on success and on failure, so the wait cursor never stays on.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Public Sub Save(ByRef P As SydaRa.DB.DBInspector.Profile)
        ' Clearing first means that with no selection the profile ends up with an empty mapping
        ' list, and the entries it now holds are the MappedTable objects built in BindTables.
        P.MappingTables.Clear()
        For Each LI As ListViewItem In LstTables.SelectedItems
            P.MappingTables.Add(LI.Tag)
        Next
    End Sub

    Private Sub BtnReload_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles BtnReload.LinkClicked
        RaiseEvent ReloadTables()
    End Sub

    Public Event ReloadTables()
End Class
