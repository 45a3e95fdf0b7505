Public Class NumericValueDialog

    ''' <summary>
    ''' Reads the spin box live, so the value is whatever it holds when read, within the bounds set
    ''' in the constructor.
    ''' </summary>
    Public ReadOnly Property SelectedValue As Decimal
        Get
            Return nudValue.Value
        End Get
    End Property

    Public Sub New(dialogTitle As String,
                   promptText As String,
                   minimum As Decimal,
                   maximum As Decimal,
                   initialValue As Decimal,
                   decimalPlaces As Integer,
                   increment As Decimal)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)

        Text = dialogTitle
        lblPrompt.Text = promptText
        nudValue.Minimum = minimum
        nudValue.Maximum = maximum
        ' A request for 9 places shows 6; a negative count shows 0.
        nudValue.DecimalPlaces = Math.Clamp(decimalPlaces, 0, 6)
        ' A zero or negative increment becomes 0.000001, one step at six places.
        nudValue.Increment = Math.Max(0.000001D, increment)
        ' Clamps so the control never gets an out-of-range value; Math.Clamp throws if minimum
        ' exceeds maximum.
        nudValue.Value = Math.Clamp(initialValue, minimum, maximum)
        ' Selects all the text so typing replaces the initial value.
        nudValue.Select(0, nudValue.Text.Length)
    End Sub

End Class
