Option Explicit On

''' <summary>
''' Callers read the three properties once the dialog closes, since each one reads its control's
''' current value rather than a stored copy.
''' </summary>
Public Class NewDocumentDialog
    Public ReadOnly Property DocumentWidth As Integer
        Get
            ' CInt rounds any fractional Value half to even, so 2.5 gives 2 and 3.5 gives 4.
            Return CInt(nudWidth.Value)
        End Get
    End Property

    Public ReadOnly Property DocumentHeight As Integer
        Get
            Return CInt(nudHeight.Value)
        End Get
    End Property

    Public ReadOnly Property BackgroundColor As Color
        Get
            ' Follows item order Transparent, White, Black; no selection (-1) also gives
            ' Transparent.
            Select Case cboBackground.SelectedIndex
                Case 1
                    Return Color.White
                Case 2
                    Return Color.Black
                Case Else
                    Return Color.Transparent
            End Select
        End Get
    End Property

    Public Sub New(defaultWidth As Integer, defaultHeight As Integer)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        ' Clamped to 1 to 16384 first, since an out-of-range Value throws; 0 becomes 1.
        nudWidth.Value = Math.Clamp(defaultWidth, CInt(nudWidth.Minimum), CInt(nudWidth.Maximum))
        nudHeight.Value = Math.Clamp(defaultHeight, CInt(nudHeight.Minimum), CInt(nudHeight.Maximum))
        ' Index 0 is the Transparent item, so the background stays transparent unless the user
        ' picks another one.
        cboBackground.SelectedIndex = 0
    End Sub
End Class
