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
            ' The OK button's DialogResult would close the form after this handler, so None keeps
            ' the dialog open.
            DialogResult = DialogResult.None
        End If
    End Sub
End Class
