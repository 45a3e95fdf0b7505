' A dialog for tuning studio workspace layout: interface scale, tool rail width, inspector width
' and four display toggles. It is seeded from a StudioSettings object and hands the values back
' through read-only properties. Choosing a preset overwrites the scale, both widths and the
' compact flag, and the last preset derives them from the current monitor. Every change ends in
' UpdatePreview, which rewrites two labels with monitor metrics and an estimated canvas width.
Imports System.Globalization

Public Class WorkspaceDesignerForm

    Public Sub New(settings As StudioSettings)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        ' A Nothing argument falls back to a default StudioSettings instance.
        Dim workspace As StudioSettings = If(settings, New StudioSettings())
        ' Clamping keeps stored values inside each control's range, because assigning an
        ' out-of-range Value to a NumericUpDown throws ArgumentOutOfRangeException.
        nudInterfaceScale.Value = Math.Clamp(workspace.InterfaceScalePercent, CInt(nudInterfaceScale.Minimum), CInt(nudInterfaceScale.Maximum))
        nudToolWidth.Value = Math.Clamp(workspace.ToolRailWidth, CInt(nudToolWidth.Minimum), CInt(nudToolWidth.Maximum))
        nudInspectorWidth.Value = Math.Clamp(workspace.InspectorWidth, CInt(nudInspectorWidth.Minimum), CInt(nudInspectorWidth.Maximum))
        chkCompactToolbar.Checked = workspace.CompactToolbar
        chkAmbientArtwork.Checked = workspace.ShowAmbientArtwork
        chkCanvasFrame.Checked = workspace.ShowFuturisticFrame
        chkReducedMotion.Checked = workspace.ReducedMotion

        cboPreset.Items.AddRange(New Object() {
            "Balanced Designer",
            "Compact / Maximum Canvas",
            "Canvas Focus",
            "Inspector Focus",
            "Production Wide",
            "Fit Current Monitor"
        })
        ' Index 0 is selected before PresetChanged is attached, so the loaded settings are not
        ' replaced by the Balanced preset values.
        cboPreset.SelectedIndex = 0
        AddHandler cboPreset.SelectedIndexChanged, AddressOf PresetChanged
        AddHandler nudInterfaceScale.ValueChanged, AddressOf PreviewChanged
        AddHandler nudToolWidth.ValueChanged, AddressOf PreviewChanged
        AddHandler nudInspectorWidth.ValueChanged, AddressOf PreviewChanged
        AddHandler chkCompactToolbar.CheckedChanged, AddressOf PreviewChanged
        AddHandler chkAmbientArtwork.CheckedChanged, AddressOf PreviewChanged
        AddHandler chkCanvasFrame.CheckedChanged, AddressOf PreviewChanged
        AddHandler chkReducedMotion.CheckedChanged, AddressOf PreviewChanged
        ' Seeding ran before any handler was attached, so this explicit call produces the first
        ' preview.
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Each property reads its control directly, so it reflects whatever the dialog shows at the
    ''' moment of reading.
    ''' </summary>
    Public ReadOnly Property InterfaceScalePercent As Integer
        Get
            Return CInt(nudInterfaceScale.Value)
        End Get
    End Property

    Public ReadOnly Property ToolRailWidth As Integer
        Get
            Return CInt(nudToolWidth.Value)
        End Get
    End Property

    Public ReadOnly Property InspectorWidth As Integer
        Get
            Return CInt(nudInspectorWidth.Value)
        End Get
    End Property

    Public ReadOnly Property CompactToolbar As Boolean
        Get
            Return chkCompactToolbar.Checked
        End Get
    End Property

    Public ReadOnly Property ShowAmbientArtwork As Boolean
        Get
            Return chkAmbientArtwork.Checked
        End Get
    End Property

    Public ReadOnly Property ShowCanvasFrame As Boolean
        Get
            Return chkCanvasFrame.Checked
        End Get
    End Property

    Public ReadOnly Property ReducedMotion As Boolean
        Get
            Return chkReducedMotion.Checked
        End Get
    End Property

    Private Sub PresetChanged(sender As Object, e As EventArgs)
        ' Case numbers must follow the item order added to cboPreset. Any other index, such as -1,
        ' changes nothing but still refreshes the preview.
        Select Case cboPreset.SelectedIndex
            Case 0
                SetWorkspaceValues(100, 290, 560, False)
            Case 1
                SetWorkspaceValues(95, 200, 380, True)
            Case 2
                SetWorkspaceValues(100, 180, 360, True)
            Case 3
                SetWorkspaceValues(100, 220, 640, False)
            Case 4
                SetWorkspaceValues(100, 310, 620, False)
            Case 5
                FitCurrentMonitorPreset()
        End Select
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Only scale, widths and the compact flag are set; the other three checkboxes keep their
    ''' state. Each assignment can fire PreviewChanged, so the preview may refresh several times per
    ''' preset.
    ''' </summary>
    Private Sub SetWorkspaceValues(scalePercent As Integer, toolWidth As Integer, inspectorWidth As Integer, compact As Boolean)
        nudInterfaceScale.Value = Math.Clamp(scalePercent, CInt(nudInterfaceScale.Minimum), CInt(nudInterfaceScale.Maximum))
        nudToolWidth.Value = Math.Clamp(toolWidth, CInt(nudToolWidth.Minimum), CInt(nudToolWidth.Maximum))
        nudInspectorWidth.Value = Math.Clamp(inspectorWidth, CInt(nudInspectorWidth.Minimum), CInt(nudInspectorWidth.Maximum))
        chkCompactToolbar.Checked = compact
    End Sub

    Private Sub FitCurrentMonitorPreset()
        Dim area = Screen.FromControl(Me).WorkingArea
        ' The factor never drops below 1.0, so below 96 DPI physical pixels are used unchanged.
        ' For example, a 2560 px area at 144 DPI gives 1.5 and a logical width of 1707, which
        ' selects 250/520 and no compact toolbar.
        Dim scaleFactor = Math.Max(1.0, DeviceDpi / 96.0)
        Dim logicalWidth = CInt(area.Width / scaleFactor)
        Dim tool As Integer
        Dim inspector As Integer
        If logicalWidth < 1050 Then
            tool = 180
            inspector = 360
        ElseIf logicalWidth < 1350 Then
            tool = 205
            inspector = 400
        ElseIf logicalWidth < 1650 Then
            tool = 235
            inspector = 460
        Else
            tool = 250
            inspector = 520
        End If
        ' The compact toolbar is chosen for logical widths under 1350, matching the two narrowest
        ' bands.
        SetWorkspaceValues(100, tool, inspector, logicalWidth < 1350)
    End Sub

    Private Sub PreviewChanged(sender As Object, e As EventArgs)
        UpdatePreview()
    End Sub

    Private Sub UpdatePreview()
        Dim area = Screen.FromControl(Me).WorkingArea
        lblMonitor.Text = String.Format(CultureInfo.InvariantCulture, "Monitor working area: {0} × {1} px • DPI {2}", area.Width, area.Height, DeviceDpi)
        ' The canvas budget is the logical width minus both panels and a 42 px allowance, floored
        ' at zero. For example, 1920 px at 96 DPI with 290 and 560 gives 1028.
        Dim canvas = Math.Max(0, CInt(area.Width / Math.Max(1.0, DeviceDpi / 96.0)) - ToolRailWidth - InspectorWidth - 42)
        lblPreview.Text = String.Format(CultureInfo.InvariantCulture, "Complete Designer preview • Tools {0}px • Canvas budget ≈ {1}px • Inspector {2}px • UI {3}%{4}", ToolRailWidth, canvas, InspectorWidth, InterfaceScalePercent, If(CompactToolbar, " • compact toolbar", String.Empty))
    End Sub

End Class
