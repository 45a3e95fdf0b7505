''' <summary>
''' Drives the main window through its menu bar as a user would and checks what each command leaves
''' behind on the canvas, the panels, the document and the settings file. Every test opens its own
''' studio with OpenStudio, which first saves a 48×32 default canvas into the settings, so panel and
''' zoom states start from a fresh window. Run clicks a menu path, closes every window the command
''' opens and returns their texts, so counting those texts counts the windows shown. Values a
''' command persists are read back through a new SettingsService, which proves they reached the
''' settings file rather than only the open form.
''' </summary>
Public Class MainFormWorkspaceTests
    <Fact>
    Public Sub LicenceLockedJobsAreRefusedInDemoMode()
        ' OpenStudio answers the licence dialog with its Demo button when no licence is present,
        ' so this studio runs in demo mode.
        Using studio = OpenStudio()
            Assert.True(ModuleLicense.IsDemoMode)
            Assert.Contains(" • DEMO", studio.Text)
            PaintSample(studio)
            ' Pixels are taken as ARGB integers, so the final comparison catches any change to the
            ' layer, even in alpha alone.
            Dim before = Pixels(Document(studio).ActiveLayer.Bitmap)
            ' The first name in each service's list is used as the menu caption, so the refusal is
            ' checked for a real effect and not for an inspector entry.
            Dim messages = Run(studio, "Universe FX", UniverseEffectService.EffectNames(0))
            messages.AddRange(Run(studio, "Legendary FX", LegendaryEffectService.EffectNames(0)))
            messages.AddRange(Run(studio, "File", "Export", "Flagship Export Center..."))
            ' Exactly one window per command is expected, and each must be the refusal. A second
            ' dialog, such as the effect's own settings, would raise the count.
            Assert.Equal(3, messages.Count)
            Assert.All(messages, Sub(m) Assert.Contains("license-locked", m))
            ' The layer is unchanged, so no refused job painted anything before it was stopped.
            Assert.Equal(before, Pixels(Document(studio).ActiveLayer.Bitmap))
        End Using
    End Sub

    <Fact>
    Public Sub FlagshipExportWorkBehindTheCheckWritesTheChosenSize()
        ' The "N" format gives a GUID of 32 hex digits without hyphens, so each run writes to its
        ' own temp file.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using document = ProjectDocument.CreateBlank("Poster", 40, 20, Color.Teal)
            ' A 40×20 document is exported at 80×80 with the "Fit" mode. The file must take the
            ' requested size, not the document's size or its aspect ratio.
            ExportService.ExportFlagshipComposite(document, path, New Size(80, 80), "Fit", "PNG", 90)
        End Using
        Using exported As New Bitmap(path)
            Assert.Equal(New Size(80, 80), exported.Size)
        End Using
        ' The file is deleted only after the Bitmap is disposed, because GDI+ keeps an image file
        ' locked while it is loaded.
        File.Delete(path)
        Using dialog As New FlagshipExportForm(New Size(40, 20))
            Dim preset = Field(Of ComboBox)(dialog, "cboPreset")
            preset.SelectedItem = "HD 1920 × 1080"
            ' Choosing another preset first proves that "Current Document" restores the size
            ' passed to the dialog rather than keeping the last preset's size.
            preset.SelectedItem = "Current Document"
            Assert.Equal(New Size(40, 20), dialog.ExportSize)
        End Using
    End Sub

    <Fact>
    Public Sub TheEffectsBrowserListsFiltersAndAppliesTheSelectedEffect()
        Using studio = OpenStudio()
            Dim category = Field(Of ComboBox)(studio, "cboEffectCategory")
            Dim list = Field(Of ListBox)(studio, "lstEffects")
            ' Opening an inspector switches the right-hand panel to its Effects tab and fills the
            ' list with that service's whole set of effects.
            Run(studio, "Legendary FX", "Open Legendary FX Inspector")
            Assert.Equal("Effects", Field(Of TabControl)(studio, "rightTabs").SelectedTab.Text)
            Assert.Equal(LegendaryEffectService.EffectNames.Length, list.Items.Count)
            Run(studio, "Universe FX", "Open Universe FX Inspector")
            Assert.Equal(UniverseEffectService.EffectNames.Length, list.Items.Count)
            Run(studio, "Creative", "Open Creative Filters Inspector")
            Assert.Equal("Creative Filters", category.SelectedItem)
            category.SelectedItem = "Classic Filters"
            ' The search filters within the chosen category, so "gray" under Classic Filters
            ' leaves only Grayscale.
            Field(Of TextBox)(studio, "txtEffectSearch").Text = "gray"
            Assert.Equal({"Grayscale"}, list.Items.Cast(Of String)())
            PaintSample(studio)
            Field(Of Button)(studio, "btnApplyEffect").PerformClick()
            ' After Grayscale, every pixel of the sample must have equal red, green and blue
            ' channels.
            Assert.All(FilterTests.Pixels(Document(studio).ActiveLayer.Bitmap), Sub(c) Assert.True(c.R = c.G AndAlso c.G = c.B))
        End Using
    End Sub

    <Fact>
    Public Sub ToolAndColourCommandsSetTheCanvasState()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Run(studio, "Tools", "Ellipse")
            Assert.Equal(EditorTool.Ellipse, canvas.Tool)
            canvas.PrimaryColor = Color.Red
            canvas.SecondaryColor = Color.Blue
            ' Setting red and blue before the swap makes each colour's new place checkable.
            Run(studio, "Tools", "Swap Foreground / Background Colors")
            Assert.Equal(Color.Blue, canvas.PrimaryColor)
            Assert.Equal(Color.Red, canvas.SecondaryColor)
            Run(studio, "Tools", "Reset Colors to Black / White")
            Assert.Equal(Color.Black, canvas.PrimaryColor)
            Assert.Equal(Color.White, canvas.SecondaryColor)
        End Using
    End Sub

    <Fact>
    Public Sub ViewCommandsZoomAndToggleTheCanvasAndSettings()
        Using studio = OpenStudio()
            Dim canvas = StudioHelpers.Canvas(studio)
            Run(studio, "View", "Actual Pixels")
            Assert.Equal(1.0F, canvas.Zoom)
            Run(studio, "View", "Zoom In")
            ' Assert.Equal with a precision compares to 3 decimal places, because the step 1.0 ×
            ' 1.15 is not exact in Single.
            Assert.Equal(1.15F, canvas.Zoom, 3)
            Run(studio, "View", "Zoom Out")
            Run(studio, "View", "Zoom Out")
            ' Zooming in once and out twice from 1.0 ends one step below it: 1.0 / 1.15 ≈ 0.870.
            Assert.Equal(1.0F / 1.15F, canvas.Zoom, 3)
            Run(studio, "View", "Fit to Window")
            ' Only a change is checked, because the fitted zoom depends on the size of the window.
            Assert.NotEqual(1.0F / 1.15F, canvas.Zoom)
            Dim settings = Field(Of StudioSettings)(studio, "_settings")
            ' Each entry pairs a View caption with the canvas's live state and the stored setting,
            ' so one loop checks every toggle.
            Dim toggles As (Caption As String, State As Func(Of Boolean), Saved As Func(Of Boolean))() = {
                ("Show Grid", Function() canvas.ShowGrid, Function() settings.ShowGrid),
                ("Snap to Grid", Function() canvas.SnapToGrid, Function() settings.SnapToGrid),
                ("Show Center Guides", Function() canvas.ShowCenterGuides, Function() settings.ShowCenterGuides),
                ("Futuristic Canvas Frame", Function() canvas.FuturisticCanvasFrame, Function() settings.ShowFuturisticFrame)}
            For Each toggle In toggles
                Dim before = toggle.State()
                Run(studio, "View", toggle.Caption)
                ' All three values are compared with the canvas state before the click. This
                ' assumes the setting and the menu check start in step with the canvas, and it
                ' requires that all three flip. The caption names the failing toggle.
                Assert.True(toggle.State() <> before AndAlso toggle.Saved() <> before AndAlso MenuItem(studio, "View", toggle.Caption).Checked <> before, toggle.Caption)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DistractionFreeHidesThePanelsAndBringsThemBack()
        Using studio = OpenStudio()
            Dim toolsHost = Field(Of Panel)(studio, "toolsHost")
            Dim inspectorHost = Field(Of Panel)(studio, "inspectorHost")
            Run(studio, "View", "Distraction-Free Canvas")
            Assert.False(toolsHost.Visible OrElse inspectorHost.Visible OrElse Field(Of ToolStrip)(studio, "toolMain").Visible)
            ' Opening a panel from the Window menu leaves distraction-free mode: both hosts
            ' return, and the Layers tab is selected.
            Run(studio, "Window", "Layers")
            Assert.True(toolsHost.Visible AndAlso inspectorHost.Visible)
            Assert.Equal("Layers", Field(Of TabControl)(studio, "rightTabs").SelectedTab.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WorkspacePresetsSetThePanelsAndSaveTheirWidths()
        Using studio = OpenStudio()
            Run(studio, "Window", "Workspace Preset", "Canvas Focus")
            Assert.False(Field(Of Panel)(studio, "inspectorHost").Visible)
            Run(studio, "Window", "Workspace Preset", "Studio Production")
            Assert.True(Field(Of Panel)(studio, "inspectorHost").Visible)
            Assert.Equal("Apex", Field(Of TabControl)(studio, "rightTabs").SelectedTab.Text)
            ' The preset's inspector width is read back through a new SettingsService, so it must
            ' already be saved to the settings file.
            Assert.Equal(760, New SettingsService().Load().InspectorWidth)
            Run(studio, "Window", "Reset Workspace Layout")
            Assert.Equal(New SettingsService().Load().ToolRailWidth, 360)
            Run(studio, "Window", "Fit Workspace to Current Monitor")
            ' Fitting to the monitor sets the window's bounds to the screen's working area, which
            ' excludes the taskbar.
            Assert.Equal(Screen.FromControl(studio).WorkingArea, studio.Bounds)
            Dim shown = Run(studio, "Window", "Flagship Reference Board...")
            ' Assert.Single requires that the reference board opens exactly one window.
            Assert.Single(shown)
        End Using
    End Sub
End Class
