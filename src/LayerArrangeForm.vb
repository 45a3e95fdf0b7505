' A dialog for choosing a layer arrangement action: each configured button carries its action, and
' a click records that action in SelectedAction and closes the form with OK.
Imports SolveFen.Services
Public Class LayerArrangeForm
    ''' <summary>
    ''' Keeps this default if the form closes without a button click.
    ''' </summary>
    Public Property SelectedAction As LayerArrangeAction = LayerArrangeAction.AlignHorizontalCenter

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
    End Sub

    Private Sub ConfigureActionButton(button As FuturisticButton, caption As String, action As LayerArrangeAction)
        button.Text = caption
        ' ChooseAction reads the action back from Tag.
        button.Tag = action
        button.Dock = DockStyle.Fill
        button.MinimumSize = New Size(120, 54)
        button.Margin = New System.Windows.Forms.Padding(6)
        AddHandler button.Click, AddressOf ChooseAction
        HelpButton = False
        RightToLeft = RightToLeft.No
        RightToLeftLayout = False
    End Sub

    Private Sub ChooseAction(sender As Object, e As EventArgs)
        Dim button = TryCast(sender, FuturisticButton)
        ' Ignores senders without an assigned action.
        If button Is Nothing OrElse button.Tag Is Nothing Then Return
        SelectedAction = CType(button.Tag, LayerArrangeAction)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
