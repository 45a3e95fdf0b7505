Partial Public Class TextPromptDialog
    Inherits CommercialFormBase

    Public ReadOnly Property EnteredText As String
        Get
            ' Returned as typed, without trimming.
            Return txtValue.Text
        End Get
    End Property

    Public Sub New(ByVal dialogTitle As String, ByVal promptText As String, ByVal initialValue As String)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        Text = dialogTitle
        lblPrompt.Text = promptText
        txtValue.Text = initialValue
        txtValue.SelectAll()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If String.IsNullOrWhiteSpace(txtValue.Text) Then
            MessageBox.Show(Me, "Enter a value before continuing.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The OK button has no DialogResult of its own, so the dialog closes only with a value.
            DialogResult = DialogResult.OK
        End If
    End Sub
End Class
