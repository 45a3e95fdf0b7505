''' <summary>
''' Lets the user pick a crop aspect ratio and margin; the ratio properties recompute width and
''' height on each read from the preset and orientation selections.
''' </summary>
Public Class CropPresetForm
    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' Index 2 maps to 16:9 in SelectedRatio, so that is the starting preset.
        cboPreset.SelectedIndex = 2
        cboOrientation.SelectedIndex = 0
    End Sub

    Public ReadOnly Property RatioWidth As Integer
        Get
            Return SelectedRatio(0)
        End Get
    End Property

    Public ReadOnly Property RatioHeight As Integer
        Get
            Return SelectedRatio(1)
        End Get
    End Property

    Public ReadOnly Property MarginPercent As Integer
        Get
            Return CInt(nudMargin.Value)
        End Get
    End Property

    Private Function SelectedRatio() As Integer()
        ' Stays 16:9 when no case matches, such as index -1 with nothing selected.
        Dim width As Integer = 16
        Dim height As Integer = 9
        Select Case cboPreset.SelectedIndex
            Case 0 : width = 1 : height = 1
            Case 1 : width = 4 : height = 5
            Case 2 : width = 16 : height = 9
            Case 3 : width = 3 : height = 2
            Case 4 : width = 2 : height = 3
            Case 5 : width = 21 : height = 9
        End Select
        ' Orientation index 1 swaps the pair, so 4:5 becomes 5:4.
        If cboOrientation.SelectedIndex = 1 Then
            Dim temp = width : width = height : height = temp
        End If
        Return New Integer() {width, height}
    End Function
End Class
