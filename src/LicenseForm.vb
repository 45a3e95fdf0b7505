''' <summary>
''' Shows the licence state and the machine id, activates a licence key, or continues in demo
''' mode (DialogResult.Ignore). Closing otherwise gives Cancel, which at start-up exits.
''' </summary>
Partial Public Class LicenseForm
    Inherits CommercialFormBase

    Public Sub New(allowDemo As Boolean)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        ' At start-up no other window is open: the dialog has no owner and must show in the
        ' taskbar, centred on the screen.
        Dim standalone = Application.OpenForms.Count = 0
        ShowInTaskbar = standalone
        StartPosition = If(standalone, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
        Dim offerDemo = allowDemo AndAlso Not ModuleLicense.IsLicensedSession
        btnDemo.Visible = offerDemo
        lblDemo.Visible = offerDemo
        btnClose.Text = If(standalone, "Exit", "Close")
        lblMachine.Text = "Machine ID: " & ModuleLicense.MachineId
        ShowResult(ModuleLicense.CheckLocalLicense())
    End Sub

    Private Sub ShowResult(result As LicenseCheckResult)
        lblState.Text = result.State.ToString() & " • " & result.Message
    End Sub

    Private Sub btnActivate_Click(sender As Object, e As EventArgs) Handles btnActivate.Click
        If String.IsNullOrWhiteSpace(txtLicenseKey.Text) Then
            MessageBox.Show(Me, "Enter a license key before activating.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Cursor = Cursors.WaitCursor
        Try
            Dim result = ModuleLicense.Activate(txtLicenseKey.Text)
            ShowResult(result)
            If result.IsLicensed Then
                DialogResult = DialogResult.OK
            Else
                MessageBox.Show(Me, result.Message, "Activation " & result.State.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnDemo_Click(sender As Object, e As EventArgs) Handles btnDemo.Click
        ModuleLicense.EnterDemoMode()
        DialogResult = DialogResult.Ignore
    End Sub
End Class
