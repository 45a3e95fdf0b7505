''' <summary>
''' Lets the user pick a new canvas width and height, starting from the current size, and exposes
''' the choice and a centering flag through read-only properties.
''' </summary>
Public Class CanvasSizeDialog

#Region "Properties"

    Public ReadOnly Property NewSize As Size
        Get
            ' Built from the spin boxes on every read; CInt rounds any fractional Decimal to the
            ' nearest integer.
            Return New Size(CInt(nudWidth.Value), CInt(nudHeight.Value))
        End Get
    End Property

    Public ReadOnly Property CenterContent As Boolean
        Get
            Return chkCenter.Checked
        End Get
    End Property

#End Region

#Region "Construction"

    Public Sub New(currentSize As Size)
        InitializeComponent()
        FuturisticThemeService.ApplyToForm(Me)
        ' Setting Value outside Minimum..Maximum throws, so a current width of 0 or 20000 becomes
        ' 1 or 16384 first.
        Me.nudWidth.Value = Math.Clamp(currentSize.Width, CInt(Me.nudWidth.Minimum), CInt(Me.nudWidth.Maximum))
        Me.nudHeight.Value = Math.Clamp(currentSize.Height, CInt(Me.nudHeight.Minimum), CInt(Me.nudHeight.Maximum))
    End Sub

#End Region

End Class
