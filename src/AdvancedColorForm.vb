''' <summary>
''' Dialog whose four read-only properties report spinner values as integers for exposure,
''' temperature, tint and vibrance, with shared helpers that set up a spinner and place a caption
''' with its editor in one table row.
''' </summary>
Public Class AdvancedColorForm
    Inherits CommercialFormBase

    Private Shared Sub ConfigureNumber(ByVal upDown As NumericUpDown, ByVal minimum As Decimal, ByVal maximum As Decimal, ByVal value As Decimal)
        upDown.Minimum = minimum
        upDown.Maximum = maximum
        ' Minimum and Maximum are set first because NumericUpDown rejects a Value outside its
        ' current range.
        upDown.Value = value
        upDown.DecimalPlaces = 0
        upDown.Increment = 1D
        upDown.Dock = DockStyle.Fill
        upDown.MinimumSize = New Size(150, 32)
        upDown.Margin = New Padding(8, 5, 0, 5)
    End Sub

    Private Shared Sub AddRow(ByVal table As TableLayoutPanel, ByVal row As Integer, ByVal caption As String, ByVal editor As Control)
        Dim captionLabel As New Label() With {
            .Text = caption,
            .AutoSize = True,
            .Anchor = AnchorStyles.Left,
            .ForeColor = Color.FromArgb(225, 228, 235),
            .Margin = New Padding(0, 10, 8, 10)
        }
        ' The caption goes in column 0 and the editor in column 1 of the same row.
        table.Controls.Add(captionLabel, 0, row)
        table.Controls.Add(editor, 1, row)
    End Sub

    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
    End Sub

    Public ReadOnly Property Exposure As Integer
        Get
            ' CInt rounds any fractional value to the nearest integer, with halves going to even,
            ' so 2.5 becomes 2.
            Return CInt(Me.nudExposure.Value)
        End Get
    End Property

    Public ReadOnly Property Temperature As Integer
        Get
            Return CInt(Me.nudTemperature.Value)
        End Get
    End Property

    Public ReadOnly Property Tint As Integer
        Get
            Return CInt(Me.nudTint.Value)
        End Get
    End Property

    Public ReadOnly Property Vibrance As Integer
        Get
            Return CInt(Me.nudVibrance.Value)
        End Get
    End Property
End Class
