Imports System.Globalization
Imports System.IO

''' <summary>
''' Read-only information window. The constructor fills every label and text box once, and the four
''' buttons open documentation, open a diagnostics report, or copy build details. The system details
''' are read from the live environment, while the feature and creator texts are fixed literals.
''' </summary>
Public Class AboutForm

    ''' <summary>
    ''' The order matters. InitializeComponent must run first because it creates the labels, text
    ''' boxes, picture boxes and buttons that every later line writes to or subscribes on. Theming
    ''' and branding come next so they act on controls that already exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        ApplyProductIcon()
        ' Combines the assembly product version reported by Application.ProductVersion with a
        ' fixed display string, separated by a bullet.
        lblVersion.Text = "Version " & Application.ProductVersion & "  •  " &
                          "V929000000.9290.0 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL"
        ' Reports the bitness of the running process, not the operating system. A 32-bit process
        ' on a 64-bit Windows still shows "32-bit" here. The OS bitness appears separately in the
        ' system text.
        lblRuntime.Text = ".NET " & Environment.Version.ToString() & "  •  " & If(Environment.Is64BitProcess, "64-bit", "32-bit")
        lblSourceStatus.Text = "COMMERCIAL GOLD SOURCE • BUILD VERIFICATION REQUIRED ON WINDOWS"
        txtFeatures.Text = BuildFeatureText()
        ' This runs inside the constructor, before the form is shown. The monitor bounds and
        ' DeviceDpi captured here reflect the form's position at construction. The copy button
        ' rebuilds this text later rather than reusing it.
        txtSystem.Text = BuildSystemText()
        txtCreator.Text = BuildCreatorText()
        lblCopyright.Text = "© 2026 Dravoto Systems • SolveFen"

        ' Handlers are wired in code instead of with Handles clauses, so each button gets exactly
        ' one subscription per form instance.
        AddHandler btnManual.Click, AddressOf BtnManual_Click
        AddHandler btnDiagnostics.Click, AddressOf BtnDiagnostics_Click
        AddHandler btnReleaseNotes.Click, AddressOf BtnReleaseNotes_Click
        AddHandler btnCopyInfo.Click, AddressOf BtnCopyInfo_Click
    End Sub

    ''' <summary>
    ''' Loads branding images, falling back from a bundled bitmap to the executable's associated
    ''' icon for the logo. It also sets the hero art and the window icon. Everything sits in one
    ''' Try, so a failure at any step skips the remaining steps instead of failing form
    ''' construction.
    ''' </summary>
    Private Sub ApplyProductIcon()
        Try
            Dim logo = AssetService.TryLoadBitmap("DravotoDesigner.png")
            If logo IsNot Nothing Then
                picLogo.Image = logo
            Else
                ' Used only when the bundled logo is not available. ToBitmap produces a separate
                ' Bitmap, so the picture box keeps its image after the Using block disposes the
                ' extracted icon.
                Using associatedIcon As Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
                    If associatedIcon IsNot Nothing Then picLogo.Image = associatedIcon.ToBitmap()
                End Using
            End If

            ' Unlike the logo, the hero art has no fallback. The picture box receives whatever
            ' TryLoadBitmap returns.
            picHeroArt.Image = AssetService.TryLoadBitmap("FuturisticStudioHero_960.png")

            ' The icon is extracted a second time, independent of the logo path. The first
            ' extraction has already been disposed, and this one runs even when the bundled logo
            ' was found.
            Using windowIcon As Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
                ' Cloned because the Using block disposes the extracted icon at End Using. The
                ' form must own an icon that stays valid for its lifetime.
                If windowIcon IsNot Nothing Then Me.Icon = CType(windowIcon.Clone(), Icon)
            End Using
        Catch ex As Exception
            ' Branding problems are logged and otherwise ignored. The form still opens, possibly
            ' with some images missing, because these pictures are decorative.
            AppLogger.LogException("About branding initialization warning", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared because it reads no form state. Each list entry becomes one line of the features box,
    ''' and String.Empty entries become blank lines that separate the headed sections.
    ''' </summary>
    Private Shared Function BuildFeatureText() As String
        Dim lines As New List(Of String) From {
            "V929000000.9290.0 929 MILLION ULTRA HIGH RESOLUTION ULTRA HIGH GOLD INTELLIGENCE MASTER FINAL",
            String.Empty,
            "COMPLETE DESIGNER PRO WORKFLOWS",
            "• Layer Batch Rename Studio • Layer Organizer Studio provides find/replace, prefix/suffix and collision-safe sequential naming with live preview and Undo/History integration.",
            "• Safe Area Guides Studio • Replace Color Studio generates action-safe, title-safe, social-safe and broadcast-safe guide sets with optional center and rule-of-thirds guides.",
            "• Every current Form and Designer file uses the V929000000 Flagship Mastered Technology contract with explicit 96-DPI baseline, monitor-safe bounds, scroll floors, focus behavior and professional hit targets.",
            "• All current and future production forms converge on CommercialFormBase; future designers no longer depend on manually adding runtime resolution registration.",
            "• Flagship Designer Master Center audits real open-window bounds, clipping risks, tab wrapping, SplitContainer safety and commercial contract compliance, then can reflow open forms without touching image data.",
            "• CHECK_DESIGNERS.bat enforces the source contract for future .Designer.vb files and rejects duplicate Dispose(Boolean) implementations before release review.",
            String.Empty,
            "COMMERCIAL FINALIZATION SYSTEMS",
            "• Commercial Release Center runs document preflight, identifies release blockers, saves reports and builds reproducible source/render/checksum packages.",
            "• Saved Version Compare Studio provides side-by-side current/saved review plus bounded absolute-pixel difference visualization.",
            "• Selection Refinement Studio expands or contracts rectangular selections with safe canvas clamping and quick pixel presets.",
            "• Commercial package output can include native ZDPS source, PNG/JPEG masters, visible-layer assets, web exports, preflight report and SHA-256 manifest.",
            String.Empty,
            "FUTURISTIC VISUAL SYSTEM",
            "• Complete Designer Workspace Center provides one monitor-aware control surface for interface scale, panel widths, toolbar density, ambient artwork, canvas frame and reduced-motion behavior.",
            "• Flagship Studio Hub provides a searchable categorized launcher for the editor command catalog and Studio workflows.",
            "• Every Form/Designer pair now carries an explicit 96-DPI, scroll-safe, resizable designer contract reinforced again at runtime after monitor DPI is known.",
            "• Owner-drawn FuturisticButton controls across designer-backed dialogs and main studio actions.",
            "• Neon FuturisticTabControl navigation plus a custom menu / toolbar / status renderer.",
            "• Vector-generated command icons for core file, transform, creative, history, effects and recovery actions.",
            "• New Dravoto multi-resolution application icon, Infinite Creative banner, cosmic workspace art and packaged futuristic studio artwork.",
            String.Empty,
            "APEX PRODUCTION TOOLSET",
            "• Apex Brush Engine adds opacity, hardness, spacing and practical Soft Shade / Precision Ink / Painter / Airbrush presets.",
            "• Apex Asset Library persists local image assets under the user-data folder and can add selected assets directly as editable layers.",
            "• Apex Project Health analyzes layer count, hidden/locked state, oversized/off-canvas content, duplicate names and estimated layer memory.",
            "• Rule-of-thirds and golden-ratio overlays extend the existing grid and center-guide system without affecting exported pixels.",
            "• Layer search filters the inspector while preserving correct underlying document-layer mapping.",
            String.Empty,
            "APEX + QUANTUM FLAGSHIP TOOLSET",
            "• Quantum Color Harmony generates Complementary, Analogous, Triadic, Split Complementary and Monochrome palettes as editable document layers.",
            "• Flagship Export Center delivers HD, 4K, social, portrait, story, web-hero and print presets without changing the source document.",
            "• Flagship Reference Board keeps local visual references beside the editing workflow with preview and path tools.",
            "• Flagship Settings Center persists interface scale, tool rail, inspector width, toolbar density, ambient art, canvas frame and reduced-motion preferences.",
            String.Empty,
            "INFINITE CREATIVE TOOLSET",
            "• Creative Generator Studio creates editable Starfield, Cosmic Dust, Checkerboard, Halftone Dots, Scanlines, Radial Rays, Diagonal Stripes and Grid Glow layers.",
            "• Symmetry & Kaleidoscope Studio adds horizontal, vertical, quadrant and 6/8/12-segment radial transformations with live preview.",
            "• Texture Overlay Studio creates Canvas Weave, Paper Grain, Film Dust, Holographic Lines, Metal Grid, Chromatic Noise, Ink Speckle and Nebula Grain overlays.",
            "• Futuristic Light Studio creates Softbox Glow, Neon Light Leak, Prismatic Flare, Horizon Glow, Spotlight, Aurora Sweep, Solar Burst and Edge Glow layers.",
            "• Gradient Map, Frame & Border, Palette Swatch, Solarize, Halftone, Bloom and Mirror Quadrants remain fully integrated.",
            String.Empty,
            "CORE EDITOR",
            "• Multi-layer .zdps v8 documents with visibility, opacity, lock state, offsets, layer labels/notes, Layer Comps, metadata and 15 persistent blend modes.",
            "• Omniframe Guide Manager stores named horizontal/vertical guides directly inside ZDPS v8 projects.",
            "• Layer Tags and Named Selection Presets add searchable project organization and reusable selection geometry to ZDPS v8.",
            "• Move, marquee, brush, eraser, line, rectangle, ellipse, gradient, text, eyedropper, crop and hand tools.",
            "• Adaptive Layer Arrange Studio aligns and distributes unlocked layers through the same Undo/History model.",
            "• Crop Preset Studio creates editable 1:1, 4:5, 16:9, 3:2, 2:3 and 21:9 crop selections.",
            "• Tone Curves, Advanced Color, Color Balance, Shadows/Highlights, Clarity, Dehaze, Smart Auto Tone, Noise Reduction and Unsharp Mask.",
            "• Smart Layer Transform, Layer Effects, Watermark/Branding, Batch Processor, Histogram intelligence, responsive export packs and Command Palette.",
            String.Empty,
            "SIGNATURE EFFECT SYSTEMS",
            "• 16 Universe FX and 24 Legendary FX with undo/history integration.",
            "• Searchable Effects Lab and Ctrl+Shift+P command routing across production and creative workflows.",
            String.Empty,
            "COMMERCIAL SAFETY",
            "• Atomic project saves, autosave recovery, Recovery Center, recent projects, diagnostics, snapshots and creative safety copies.",
            "• DPI-aware designers, resize-safe layouts, scroll-safe dialogs, executable/installer branding assets and release documentation."
        }

        ' Join puts a newline only between entries. A String.Empty entry between two texts
        ' therefore yields one blank line, and the result has no trailing newline.
        Return String.Join(Environment.NewLine, lines)
    End Function

    ''' <summary>
    ''' An instance method rather than Shared because it needs the form itself for
    ''' Screen.FromControl and DeviceDpi. It is called both at construction and from the copy
    ''' button, so its values reflect the moment of each call.
    ''' </summary>
    Private Function BuildSystemText() As String
        ' Bounds is the full monitor rectangle, including any taskbar area, of the screen that
        ' Screen.FromControl selects for this form. WorkingArea would exclude the taskbar.
        Dim displayBounds As Rectangle = Screen.FromControl(Me).Bounds
        ' Numeric values are formatted with the invariant culture, so for example 8 processors and
        ' a 1920 × 1080 display read the same under any regional setting. The Boolean fields print
        ' as True or False.
        Return "PRODUCT" & Environment.NewLine &
               "SolveFen" & Environment.NewLine &
               "V929000000.9290.0 929 Million Ultra High Resolution Ultra Gold Intelligence Master FINAL" & Environment.NewLine &
               Environment.NewLine &
               "RUNTIME" & Environment.NewLine &
               "Operating system: " & Environment.OSVersion.ToString() & Environment.NewLine &
               ".NET runtime: " & Environment.Version.ToString() & Environment.NewLine &
               "64-bit OS: " & Environment.Is64BitOperatingSystem.ToString() & Environment.NewLine &
               "64-bit process: " & Environment.Is64BitProcess.ToString() & Environment.NewLine &
               "Logical processors: " & Environment.ProcessorCount.ToString(CultureInfo.InvariantCulture) & Environment.NewLine &
               Environment.NewLine &
               "DISPLAY" & Environment.NewLine &
               "Display bounds: " & displayBounds.Width.ToString(CultureInfo.InvariantCulture) & " × " &
               displayBounds.Height.ToString(CultureInfo.InvariantCulture) & Environment.NewLine &
               "Form DPI: " & Me.DeviceDpi.ToString(CultureInfo.InvariantCulture) & Environment.NewLine &
               Environment.NewLine &
               "PATHS" & Environment.NewLine &
               "Application base: " & AppContext.BaseDirectory & Environment.NewLine &
               "Logs: " & AppPaths.LogDirectory
    End Function

    ''' <summary>
    ''' Shared and constant. It returns the same fixed creator and release text every time.
    ''' </summary>
    Private Shared Function BuildCreatorText() As String
        Return "CREATOR & PUBLISHER" & Environment.NewLine &
               Environment.NewLine &
               "SolveFen is created and published by Dravoto Systems as part of its creative software line." & Environment.NewLine &
               Environment.NewLine &
               "V929000000 advances the adaptive commercial form system with two-stage restore/DPI stabilization, post-layout button reachability repair, and stronger runtime viewport auditing: every current Form/Designer pair inherits CommercialFormBase, the Designer Master Center provides runtime preflight and safe reflow, and packaged future-form templates plus the automated designer gate keep later screens on the same commercial DPI/monitor contract. Layer Organizer, Replace Color, Layer Batch Rename, Safe Area Guides and the existing flagship creative stack remain integrated without weakening Undo/History or ZDPS project safety." & Environment.NewLine &
               Environment.NewLine &
               "DESIGN DIRECTION" & Environment.NewLine &
               "• A distinctive desktop creative environment without requiring a cloud workflow." & Environment.NewLine &
               "• Generated textures, lights, frames and patterns remain separate editable layers whenever practical." & Environment.NewLine &
               "• Strong project recovery, history and diagnostics for long editing sessions." & Environment.NewLine &
               "• Universe, Legendary and Infinite Creative systems form a recognizable visual identity while preserving practical image-editing fundamentals." & Environment.NewLine &
               Environment.NewLine &
               "RELEASE NOTE" & Environment.NewLine &
               "This package is delivered as Commercial Gold source. Compilation, code signing, installer compilation and release testing must be performed on the target Windows build environment before public distribution."
    End Function

    ''' <summary>
    ''' Both documentation buttons delegate to one helper. They differ only in the file name and the
    ''' dialog caption.
    ''' </summary>
    Private Sub BtnManual_Click(sender As Object, e As EventArgs)
        OpenDocumentationFile("USER_MANUAL.md", "User Manual")
    End Sub
    Private Sub BtnReleaseNotes_Click(sender As Object, e As EventArgs)
        OpenDocumentationFile("RELEASE_NOTES.md", "Release Notes")
    End Sub

    ''' <summary>
    ''' Resolves the file under a Documentation subfolder of the application base directory. For
    ''' example, USER_MANUAL.md becomes base\Documentation\USER_MANUAL.md.
    ''' </summary>
    Private Sub OpenDocumentationFile(fileName As String, titleText As String)
        Dim filePath = Path.Combine(AppContext.BaseDirectory, "Documentation", fileName)
        ' A missing file gets an informational message and an early Return. Opening is attempted
        ' only for a file that exists at check time.
        If Not File.Exists(filePath) Then
            MessageBox.Show(Me, "The requested document is located in the Documentation folder of the source package.", titleText, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            ' The file opens in the associated application. If no application is associated, the
            ' exception is shown as a message.
            ShellLauncher.Open(filePath)
        Catch ex As Exception
            ' The caption reuses titleText, so the error box names the document that failed to
            ' open.
            MessageBox.Show(Me, ex.Message, titleText, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The report is built and the dialog is shown inside one Try. An exception from either is
    ''' shown as an error box instead of escaping the click handler.
    ''' </summary>
    Private Sub BtnDiagnostics_Click(sender As Object, e As EventArgs)
        Try
            ' Passes Nothing for both BuildReport arguments. The Using block disposes the dialog
            ' once the modal ShowDialog call returns.
            Using dialog As New DiagnosticsForm(DiagnosticsService.BuildReport(Nothing, Nothing))
                dialog.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Diagnostics", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the system text at click time instead of copying txtSystem. If the form has moved
    ''' to another monitor since it opened, the copied bounds and DPI can differ from what is
    ''' displayed.
    ''' </summary>
    Private Sub BtnCopyInfo_Click(sender As Object, e As EventArgs)
        Try
            ' Clipboard.SetText can throw when the clipboard is held by another process. The Catch
            ' turns that into a status message rather than an error dialog.
            Clipboard.SetText("SolveFen " & Application.ProductVersion & Environment.NewLine & BuildSystemText())
            lblCopyStatus.Text = "Build information copied to clipboard."
        Catch ex As Exception
            ' The label shows either the success text or the exception message, so the outcome of
            ' the last attempt stays visible without a popup.
            lblCopyStatus.Text = "Clipboard copy failed: " & ex.Message
        End Try
    End Sub

End Class
