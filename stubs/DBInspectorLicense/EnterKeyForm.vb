' Stand-in for the licence library (not part of this program): LicenseManager.EnterKeyForm.
Namespace LicenseManager

    ''' <summary>Asks for a registration key and stores it under the licence's registry value name.</summary>
    Public Class EnterKeyForm
        Inherits Form

        Private ReadOnly Store As SydaRa.RegistryEditor
        Private ReadOnly License As DBInspectorLicense.DBInspectorLicenseGenerator
        Private ReadOnly TxtKey As New TextBox()

        Public Sub New(ByVal Registry As SydaRa.RegistryEditor, ByVal License As DBInspectorLicense.DBInspectorLicenseGenerator)
            Store = Registry
            Me.License = License

            Text = "Register"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(360, 110)

            Dim LblKey As New Label()
            LblKey.Text = "Please enter your registration key:"
            LblKey.AutoSize = True
            LblKey.Location = New Point(12, 12)

            TxtKey.Name = "TxtKey"
            TxtKey.Location = New Point(12, 36)
            TxtKey.Width = 336

            Dim BtnOK As New Button()
            BtnOK.Name = "BtnOK"
            BtnOK.Text = "OK"
            BtnOK.Location = New Point(192, 72)
            AddHandler BtnOK.Click, AddressOf BtnOK_Click

            Dim BtnCancel As New Button()
            BtnCancel.Name = "BtnCancel"
            BtnCancel.Text = "Cancel"
            BtnCancel.Location = New Point(273, 72)
            BtnCancel.DialogResult = DialogResult.Cancel

            Controls.AddRange(New Control() {LblKey, TxtKey, BtnOK, BtnCancel})
            AcceptButton = BtnOK
            CancelButton = BtnCancel
        End Sub

        Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            Store.SetKey(License.RegistryKey, TxtKey.Text.Trim())
            Try
                License.Validate(TxtKey.Text.Trim(), 0)
            Catch
            End Try
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace
