' Collects export settings from a dialog: pixel size, image format, fit mode and JPEG quality.
' Choosing a size preset fills the width and height spinners through SetSize, and the "Current
' Document" preset reuses the size given to the constructor. Changing the format turns the quality
' spinner on only for JPEG. Callers read the choices through the read-only properties, which fall
' back to "PNG" and "Fit" when nothing is selected.
Partial Public Class FlagshipExportForm

    Private ReadOnly _documentSize As Size

    ''' <summary>
    ''' Puts a left-aligned caption label in column 0 and the editor in column 1 of the same grid
    ''' row, both docked to fill their cells.
    ''' </summary>
    Private Shared Sub AddRow(grid As TableLayoutPanel, row As Integer, caption As String, editor As Control)
        grid.Controls.Add(New Label() With {
            .Text = caption,
            .Dock = DockStyle.Fill,
            .TextAlign = ContentAlignment.MiddleLeft,
            .AutoSize = True,
            .Margin = New Padding(0, 7, 10, 7)
        }, 0, row)
        editor.Dock = DockStyle.Fill
        editor.Margin = New Padding(0, 4, 0, 4)
        grid.Controls.Add(editor, 1, row)
    End Sub

    Public Sub New(currentSize As Size)
        MyBase.New()
        ' Stored before the preset index is set below, because the "Current Document" case reads
        ' it.
        _documentSize = currentSize
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ' This raises SelectedIndexChanged, and "Current Document" sets the document size through
        ' SetSize. NumericUpDown.Value throws outside Minimum..Maximum, so SetSize clamps it first,
        ' e.g. 20000 × 8 becomes 16384 × 16.
        cboPreset.SelectedIndex = 0
        ' If the index changes, this runs the format handler, which sets whether the quality
        ' spinner is enabled.
        cboFormat.SelectedIndex = 0
        cboMode.SelectedIndex = 0
    End Sub

    Public ReadOnly Property ExportSize As Size
        Get
            Return New Size(CInt(nudWidth.Value), CInt(nudHeight.Value))
        End Get
    End Property

    Public ReadOnly Property ExportFormatName As String
        Get
            Return If(cboFormat.SelectedItem Is Nothing, "PNG", cboFormat.SelectedItem.ToString())
        End Get
    End Property
    Public ReadOnly Property ExportModeName As String
        Get
            Return If(cboMode.SelectedItem Is Nothing, "Fit", cboMode.SelectedItem.ToString())
        End Get
    End Property
    Public ReadOnly Property JpegQuality As Integer
        Get
            Return CInt(nudQuality.Value)
        End Get
    End Property

    Private Sub cboPreset_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPreset.SelectedIndexChanged
        ' Matches on the item's exact text. With no selection, it falls back to the document size.
        ' Text that matches no case leaves the width and height as they were.
        Select Case If(cboPreset.SelectedItem Is Nothing, "Current Document", cboPreset.SelectedItem.ToString())
            Case "Current Document" : SetSize(_documentSize.Width, _documentSize.Height)
            Case "HD 1920 × 1080" : SetSize(1920, 1080)
            Case "4K UHD 3840 × 2160" : SetSize(3840, 2160)
            Case "Social Square 1080 × 1080" : SetSize(1080, 1080)
            Case "Portrait 1080 × 1350" : SetSize(1080, 1350)
            Case "Story / Reel 1080 × 1920" : SetSize(1080, 1920)
            Case "Web Hero 2560 × 1440" : SetSize(2560, 1440)
            Case "Print 3000 × 2400" : SetSize(3000, 2400)
        End Select
    End Sub

    Private Sub cboFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFormat.SelectedIndexChanged
        ' The comparison ignores case, so "jpeg" also enables the quality spinner.
        nudQuality.Enabled = String.Equals(ExportFormatName, "JPEG", StringComparison.OrdinalIgnoreCase)
    End Sub

    Private Sub SetSize(width As Integer, height As Integer)
        nudWidth.Value = Math.Clamp(width, CInt(nudWidth.Minimum), CInt(nudWidth.Maximum))
        nudHeight.Value = Math.Clamp(height, CInt(nudHeight.Minimum), CInt(nudHeight.Maximum))
    End Sub

End Class
