''' <summary>
''' Applies a dark color theme and responsive sizing rules to WinForms windows and to every control
''' nested inside them. ApplyToForm colors the form, themes the whole control tree, then sets DPI
''' scaling, the scroll policy and layout normalization, and registers the form with
''' AdaptiveResolutionService. ApplyMainForm and ApplyStudioForm run ApplyToForm first and then
''' override border, placement and scrolling, so their settings win. The Tag text
''' "PreserveNoAutoScroll" on a form or TableLayoutPanel keeps automatic scrolling off. Most size,
''' margin and padding changes take Math.Max against the current value, so larger designer values
''' survive repeated passes.
''' </summary>
Public NotInheritable Class FuturisticThemeService
    ''' <summary>
    ''' The private constructor prevents instances; every member of the class is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Sub ApplyToForm(targetForm As Form)
        ' A null form is ignored without error, as in every public entry point of this class.
        If targetForm Is Nothing Then
            Return
        End If

        targetForm.BackColor = Color.FromArgb(10, 14, 25)
        targetForm.ForeColor = Color.FromArgb(232, 239, 252)
        ' A new Font object is created on each call, so every themed form gets its own instance.
        targetForm.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
        ' If validation fails, focus stays on the invalid control instead of moving on.
        targetForm.AutoValidate = AutoValidate.EnablePreventFocusChange
        targetForm.AccessibleRole = AccessibleRole.Window
        ' The form receives key events before the focused child control does.
        targetForm.KeyPreview = True

        ' Theming runs before ConfigureResponsiveWindow. Normalization only raises minima with
        ' Math.Max, so a layout-managed button keeps its themed 82-pixel minimum width even though
        ' normalization asks for only 76.
        ApplyToControls(targetForm.Controls)
        ConfigureResponsiveWindow(targetForm)
    End Sub

    ''' <summary>
    ''' Applies a modern shell presentation to the primary workstation window while
    ''' preserving the caller-defined shell size and preventing the main canvas from
    ''' using unreachable desktop-sized auto-scroll ranges at lower screen scales.
    ''' </summary>
    ''' <param name="targetForm">Primary form that orchestrates the studio workspace.</param>
    Public Shared Sub ApplyMainForm(targetForm As Form)
        If targetForm Is Nothing Then
            Return
        End If

        ' ApplyToForm must run first because it turns AutoScroll on for untagged forms. The lines
        ' below then overwrite that choice.
        ApplyToForm(targetForm)

        ' The main form never auto-scrolls, whatever its Tag says. ApplyResponsiveFormBounds is
        ' not called here, so the caller's size is kept.
        targetForm.AutoScroll = False
        targetForm.AutoScrollMinSize = Size.Empty
        targetForm.FormBorderStyle = FormBorderStyle.Sizable
        targetForm.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Applies the shared studio dialog presentation to secondary tool windows
    ''' and keeps them scrollable when their internal content exceeds the window.
    ''' </summary>
    ''' <param name="targetForm">Secondary studio form to harmonize.</param>
    Public Shared Sub ApplyStudioForm(targetForm As Form)
        If targetForm Is Nothing Then
            Return
        End If

        ' The shared theme runs first. Every setting below replaces what ApplyToForm chose for the
        ' same property.
        ApplyToForm(targetForm)
        targetForm.FormBorderStyle = FormBorderStyle.Sizable
        targetForm.StartPosition = FormStartPosition.CenterParent
        targetForm.ShowInTaskbar = False
        targetForm.SizeGripStyle = SizeGripStyle.Show
        targetForm.MaximizeBox = True
        targetForm.MinimizeBox = False

        ' The Tag check runs again here because ApplyToForm already set a 32-pixel scroll margin;
        ' untagged studio forms get 28 pixels instead.
        If PreservesFormAutoScroll(targetForm) Then
            targetForm.AutoScroll = False
            targetForm.AutoScrollMinSize = Size.Empty
        Else
            targetForm.AutoScroll = True
            targetForm.AutoScrollMargin = New Size(28, 28)
        End If

        ' The minimum is raised to at least 640x460 and never lowered here. For example, a
        ' designer minimum of 500x600 becomes 640x600.
        Dim minimumWidth As Integer = Math.Max(640, targetForm.MinimumSize.Width)
        Dim minimumHeight As Integer = Math.Max(460, targetForm.MinimumSize.Height)
        targetForm.MinimumSize = New Size(minimumWidth, minimumHeight)
        NormalizeResponsiveControls(targetForm.Controls)
        ' This call can lower these minima again to fit the screen. For example, on a 600-wide
        ' working area at 96 DPI the maximum width is min(552, 564) = 552, so a 640 minimum width
        ' becomes 552.
        ApplyResponsiveFormBounds(targetForm)
    End Sub

    ''' <summary>
    ''' Returns <see langword="True"/> for forms that intentionally own their
    ''' complete internal layout and therefore should not receive a global scroll
    ''' viewport around compact top-level workspaces.
    ''' </summary>
    ''' <param name="targetForm">Form evaluated for scroll ownership.</param>
    ''' <returns><see langword="True"/> when automatic form scrolling must stay disabled.</returns>
    Private Shared Function PreservesFormAutoScroll(targetForm As Form) As Boolean
        If targetForm Is Nothing Then
            Return False
        End If

        ' The Tag is compared as invariant text using a case-insensitive ordinal match. A Tag that
        ' is Nothing or holds any other value gives False.
        Return String.Equals(Convert.ToString(targetForm.Tag, Globalization.CultureInfo.InvariantCulture),
                             "PreserveNoAutoScroll",
                             StringComparison.OrdinalIgnoreCase)
    End Function


    ''' <summary>
    ''' Each control matches at most one branch of the ElseIf chain below. The FuturisticButton
    ''' handling is a separate test that runs before the chain.
    ''' </summary>
    Private Shared Sub ApplyToControls(controlCollection As Control.ControlCollection)
        For Each control As Control In controlCollection
            Dim futuristicButton = TryCast(control, FuturisticButton)
            If futuristicButton IsNot Nothing Then
                ' Buttons placed by a dock or layout panel get a minimum of at least 82x44 so the
                ' panel can wrap them.
                If IsLayoutManagedActionButton(futuristicButton) Then
                    futuristicButton.MinimumSize = New Size(Math.Max(82, futuristicButton.MinimumSize.Width),
                                                            Math.Max(44, futuristicButton.MinimumSize.Height))
                Else
                    futuristicButton.AutoSize = False
                    ' Free-standing buttons have their minimum cut down to their current size. For
                    ' example, a 120x50 minimum on a 100x40 button becomes 100x40; negative values
                    ' are clamped to 0.
                    futuristicButton.MinimumSize = New Size(Math.Min(Math.Max(0, futuristicButton.MinimumSize.Width), Math.Max(0, futuristicButton.Width)),
                                                            Math.Min(Math.Max(0, futuristicButton.MinimumSize.Height), Math.Max(0, futuristicButton.Height)))
                    futuristicButton.AutoEllipsis = True
                End If
                ' Corner radius is raised to at least 12 and never lowered.
                futuristicButton.CornerRadius = Math.Max(12.0F, futuristicButton.CornerRadius)
            End If

            If TypeOf control Is ListView Then
                Dim listView = DirectCast(control, ListView)
                listView.BackColor = Color.FromArgb(14, 20, 33)
                listView.ForeColor = Color.FromArgb(229, 238, 252)
                listView.BorderStyle = BorderStyle.FixedSingle
                listView.FullRowSelect = True
            ElseIf TypeOf control Is PictureBox Then
                Dim pictureBox = DirectCast(control, PictureBox)
                ' Only the default system background is replaced, so a color chosen in the
                ' designer is kept.
                If pictureBox.BackColor = SystemColors.Control Then
                    pictureBox.BackColor = Color.FromArgb(16, 21, 32)
                End If
            ElseIf TypeOf control Is TextBox Then
                Dim textBox = DirectCast(control, TextBox)
                textBox.BackColor = Color.FromArgb(15, 21, 34)
                textBox.ForeColor = Color.FromArgb(230, 239, 255)
                textBox.BorderStyle = BorderStyle.FixedSingle
                ' Only the minimum height is raised, to at least 32; the minimum width is left
                ' unchanged.
                textBox.MinimumSize = New Size(textBox.MinimumSize.Width, Math.Max(32, textBox.MinimumSize.Height))
            ElseIf TypeOf control Is ComboBox Then
                Dim comboBox = DirectCast(control, ComboBox)
                comboBox.BackColor = Color.FromArgb(18, 25, 40)
                comboBox.ForeColor = Color.FromArgb(232, 239, 252)
                comboBox.FlatStyle = FlatStyle.Flat
                comboBox.MinimumSize = New Size(comboBox.MinimumSize.Width, Math.Max(32, comboBox.MinimumSize.Height))
            ElseIf TypeOf control Is ListBox Then
                Dim listBox = DirectCast(control, ListBox)
                listBox.BackColor = Color.FromArgb(14, 20, 33)
                listBox.ForeColor = Color.FromArgb(229, 238, 252)
                listBox.BorderStyle = BorderStyle.FixedSingle
            ElseIf TypeOf control Is CheckedListBox Then
                Dim checkedListBox = DirectCast(control, ListBox)
                checkedListBox.BackColor = Color.FromArgb(14, 20, 33)
                checkedListBox.ForeColor = Color.FromArgb(229, 238, 252)
                checkedListBox.BorderStyle = BorderStyle.FixedSingle
            ElseIf TypeOf control Is NumericUpDown Then
                Dim numericUpDown = DirectCast(control, NumericUpDown)
                numericUpDown.BackColor = Color.FromArgb(18, 25, 40)
                numericUpDown.ForeColor = Color.FromArgb(232, 239, 252)
                numericUpDown.MinimumSize = New Size(numericUpDown.MinimumSize.Width, Math.Max(32, numericUpDown.MinimumSize.Height))
            ElseIf TypeOf control Is GroupBox Then
                control.ForeColor = Color.FromArgb(113, 216, 255)
                control.BackColor = Color.FromArgb(12, 17, 29)
            ElseIf TypeOf control Is CheckBox Then
                Dim checkBox = DirectCast(control, CheckBox)
                checkBox.ForeColor = Color.FromArgb(218, 229, 247)
                checkBox.BackColor = Color.Transparent
            ElseIf TypeOf control Is RadioButton Then
                Dim radioButton = DirectCast(control, RadioButton)
                radioButton.ForeColor = Color.FromArgb(218, 229, 247)
                radioButton.BackColor = Color.Transparent
            ElseIf TypeOf control Is TrackBar Then
                control.BackColor = Color.FromArgb(12, 17, 29)
                control.ForeColor = Color.FromArgb(102, 218, 255)
            ElseIf TypeOf control Is TabPage Then
                control.BackColor = Color.FromArgb(11, 16, 28)
                control.ForeColor = Color.FromArgb(230, 239, 255)
            ElseIf TypeOf control Is Panel AndAlso Not TypeOf control Is FuturisticCardPanel AndAlso Not TypeOf control Is FlowLayoutPanel AndAlso Not TypeOf control Is TableLayoutPanel Then
                If control.BackColor = SystemColors.Control Then
                    control.BackColor = Color.FromArgb(12, 17, 29)
                End If
            ElseIf TypeOf control Is Label Then
                ' Only labels still using the default or black text color are recolored, so
                ' deliberate accent colors survive.
                If control.ForeColor = SystemColors.ControlText OrElse control.ForeColor = Color.Black Then
                    control.ForeColor = Color.FromArgb(220, 230, 247)
                End If
            ElseIf TypeOf control Is FlowLayoutPanel OrElse TypeOf control Is TableLayoutPanel Then
                If control.BackColor = SystemColors.Control OrElse control.BackColor = Color.Transparent Then
                    control.BackColor = Color.Transparent
                End If
            End If

            ' The method recurses into any control with children, so the whole tree below the form
            ' is themed.
            If control.HasChildren Then
                ApplyToControls(control.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Identifies tabular or docked action buttons that must keep their shell size
    ''' so the next designer toolbar can wrap with its panel instead of overlapping
    ''' its neighbors.
    ''' </summary>
    ''' <param name="button">Button tested against the local layout contract.</param>
    ''' <returns><see langword="True"/> when the button is governed by a parent layout manager.</returns>
    Private Shared Function IsLayoutManagedActionButton(button As Control) As Boolean
        ' A control with no parent is never treated as layout-managed, even if it is docked.
        If button Is Nothing OrElse button.Parent Is Nothing Then
            Return False
        End If

        ' Any dock style other than None counts as layout-managed, including Fill.
        If button.Dock <> DockStyle.None Then
            Return True
        End If

        Return TypeOf button.Parent Is FlowLayoutPanel OrElse TypeOf button.Parent Is TableLayoutPanel
    End Function


    ''' <summary>
    ''' Sets up DPI scaling, the scroll policy and layout normalization, then hands the form to the
    ''' resolution service. ApplyToForm calls it after theming.
    ''' </summary>
    Private Shared Sub ConfigureResponsiveWindow(targetForm As Form)
        If targetForm Is Nothing Then
            Return
        End If

        ' Layout scales with the monitor DPI rather than with the font.
        targetForm.AutoScaleMode = AutoScaleMode.Dpi

        ' Untagged forms scroll with a 32-pixel margin. Tagged forms also have any earlier scroll
        ' minimum cleared.
        If PreservesFormAutoScroll(targetForm) Then
            targetForm.AutoScroll = False
            targetForm.AutoScrollMinSize = Size.Empty
        Else
            targetForm.AutoScroll = True
            targetForm.AutoScrollMargin = New Size(32, 32)
        End If
        ' Normalization runs before registration, so the first reflow sees the adjusted minima and
        ' margins.
        NormalizeResponsiveControls(targetForm.Controls)

        ' The form is registered first and then reflowed at once; the current visibility is passed
        ' to ReflowNow.
        AdaptiveResolutionService.Register(targetForm)
        AdaptiveResolutionService.ReflowNow(targetForm, targetForm.Visible)
    End Sub

    Private Shared Sub ResponsiveFormDpiChanged(sender As Object, e As EventArgs)
        Dim targetForm = TryCast(sender, Form)
        If targetForm IsNot Nothing Then
            NormalizeResponsiveControls(targetForm.Controls)
            ApplyResponsiveFormBounds(targetForm)
        End If
    End Sub

    Private Shared Sub ResponsiveFormBoundsChanged(sender As Object, e As EventArgs)
        Dim targetForm = TryCast(sender, Form)
        If targetForm IsNot Nothing Then
            NormalizeResponsiveControls(targetForm.Controls)
            ApplyResponsiveFormBounds(targetForm)
        End If
    End Sub

    Private Shared Sub ApplyResponsiveFormBounds(targetForm As Form)
        ' Disposed and maximized forms are left untouched; only normal or minimized windows are
        ' resized and moved.
        If targetForm Is Nothing OrElse targetForm.IsDisposed OrElse targetForm.WindowState = FormWindowState.Maximized Then
            Return
        End If

        Dim workingArea = Screen.FromControl(targetForm).WorkingArea
        ' The scale is DeviceDpi / 96, floored at 1. At 144 DPI this gives 1.5 and margins of 36;
        ' below 96 DPI the margins stay at 24.
        Dim dpiScale = Math.Max(1.0F, targetForm.DeviceDpi / 96.0F)
        Dim marginX = Math.Max(16, CInt(24.0F * dpiScale))
        Dim marginY = Math.Max(16, CInt(24.0F * dpiScale))
        ' The floors of 420 and 300 keep a usable size on very small working areas, even if that
        ' exceeds the screen minus its margins.
        Dim availableWidth = Math.Max(420, workingArea.Width - marginX * 2)
        Dim availableHeight = Math.Max(300, workingArea.Height - marginY * 2)
        ' For example, a 1920x1040 working area at 144 DPI gives a maximum width of min(1848,
        ' 1804) = 1804 and a maximum height of min(968, 956) = 956.
        Dim maximumWidth = Math.Min(availableWidth, Math.Max(420, CInt(Math.Floor(workingArea.Width * 0.94))))
        Dim maximumHeight = Math.Min(availableHeight, Math.Max(300, CInt(Math.Floor(workingArea.Height * 0.92))))
        ' The minimum is capped at the maximum so the Math.Clamp calls below get ordered bounds;
        ' Math.Clamp throws when min exceeds max.
        Dim minimumWidth = Math.Min(Math.Max(320, targetForm.MinimumSize.Width), maximumWidth)
        Dim minimumHeight = Math.Min(Math.Max(180, targetForm.MinimumSize.Height), maximumHeight)

        targetForm.MinimumSize = New Size(minimumWidth, minimumHeight)
        If PreservesFormAutoScroll(targetForm) Then
            targetForm.AutoScrollMinSize = Size.Empty
        Else
            ' The scroll minimum only grows and is capped at the maximum size. For example, a 640
            ' minimum width with a 36 margin gives max(existing, 604).
            targetForm.AutoScrollMinSize = New Size(Math.Min(maximumWidth, Math.Max(targetForm.AutoScrollMinSize.Width, Math.Max(300, minimumWidth - marginX))),
                                                    Math.Min(maximumHeight, Math.Max(targetForm.AutoScrollMinSize.Height, Math.Max(160, minimumHeight - marginY))))
        End If

        ' The current size is clamped into the range, and each dimension is written only when it
        ' actually changes.
        Dim boundedWidth = Math.Clamp(targetForm.Width, minimumWidth, maximumWidth)
        Dim boundedHeight = Math.Clamp(targetForm.Height, minimumHeight, maximumHeight)
        If targetForm.Width <> boundedWidth Then
            targetForm.Width = boundedWidth
        End If

        If targetForm.Height <> boundedHeight Then
            targetForm.Height = boundedHeight
        End If

        ' For example, a 1804-wide form on a 1920-wide area with margin 36 gives minimumLeft = 36
        ' and maximumLeft = max(36, 80) = 80, so Left is clamped to 36..80.
        Dim minimumLeft = workingArea.Left + Math.Min(marginX, Math.Max(0, workingArea.Width - targetForm.Width))
        Dim minimumTop = workingArea.Top + Math.Min(marginY, Math.Max(0, workingArea.Height - targetForm.Height))
        ' Math.Max keeps maximumLeft at or above minimumLeft when the form is wider than the area
        ' minus its margins, so Clamp never gets reversed bounds.
        Dim maximumLeft = Math.Max(minimumLeft, workingArea.Right - targetForm.Width - marginX)
        Dim maximumTop = Math.Max(minimumTop, workingArea.Bottom - targetForm.Height - marginY)
        targetForm.Left = Math.Clamp(targetForm.Left, minimumLeft, maximumLeft)
        targetForm.Top = Math.Clamp(targetForm.Top, minimumTop, maximumTop)
    End Sub

    ''' <summary>
    ''' This layout pass can run more than once on the same form; studio forms get it from both
    ''' ConfigureResponsiveWindow and ApplyStudioForm. Because it uses Max and Min against current
    ''' values, a repeated run changes nothing further.
    ''' </summary>
    Private Shared Sub NormalizeResponsiveControls(controlCollection As Control.ControlCollection)
        For Each control As Control In controlCollection
            Dim futuristicButton = TryCast(control, FuturisticButton)
            If futuristicButton IsNot Nothing Then
                ' Text that does not fit is shown with an ellipsis instead of being clipped.
                futuristicButton.AutoEllipsis = True
                If IsLayoutManagedActionButton(futuristicButton) Then
                    ' This 76-pixel minimum width is lower than the 82 set during theming;
                    ' Math.Max keeps the larger value.
                    futuristicButton.MinimumSize = New Size(Math.Max(76, futuristicButton.MinimumSize.Width),
                                                            Math.Max(44, futuristicButton.MinimumSize.Height))
                    futuristicButton.Margin = New Padding(Math.Max(4, futuristicButton.Margin.Left),
                                                          Math.Max(4, futuristicButton.Margin.Top),
                                                          Math.Max(4, futuristicButton.Margin.Right),
                                                          Math.Max(4, futuristicButton.Margin.Bottom))
                    futuristicButton.Padding = New Padding(Math.Max(9, futuristicButton.Padding.Left),
                                                           Math.Max(4, futuristicButton.Padding.Top),
                                                           Math.Max(9, futuristicButton.Padding.Right),
                                                           Math.Max(4, futuristicButton.Padding.Bottom))
                Else
                    futuristicButton.AutoSize = False
                    Dim designHeight = Math.Max(0, futuristicButton.Height)
                    Dim designWidth = Math.Max(0, futuristicButton.Width)
                    ' A button with zero width and height keeps its minimum. Otherwise each
                    ' positive dimension caps the minimum, as in ApplyToControls.
                    If designWidth > 0 OrElse designHeight > 0 Then
                        futuristicButton.MinimumSize = New Size(If(designWidth > 0, Math.Min(futuristicButton.MinimumSize.Width, designWidth), futuristicButton.MinimumSize.Width),
                                                                If(designHeight > 0, Math.Min(futuristicButton.MinimumSize.Height, designHeight), futuristicButton.MinimumSize.Height))
                    End If
                End If
                ' Every themed button can be reached with the Tab key.
                futuristicButton.TabStop = True
                ' An empty accessible name is filled from the button text with mnemonic ampersands
                ' removed. For example, "&Save" becomes "Save".
                If String.IsNullOrWhiteSpace(futuristicButton.AccessibleName) AndAlso Not String.IsNullOrWhiteSpace(futuristicButton.Text) Then
                    futuristicButton.AccessibleName = futuristicButton.Text.Replace("&", String.Empty)
                End If
            End If

            Dim tabPage = TryCast(control, TabPage)
            If tabPage IsNot Nothing Then
                ' Tab pages always scroll when their content overflows.
                tabPage.AutoScroll = True
                tabPage.AutoScrollMargin = New Size(12, 12)
            End If

            Dim tabControl = TryCast(control, TabControl)
            If tabControl IsNot Nothing Then
                tabControl.HotTrack = True
                ' FuturisticTabControl always gets fixed-size tabs on multiple rows. Other tab
                ' controls use normal sizing.
                If TypeOf tabControl Is FuturisticTabControl Then
                    tabControl.SizeMode = TabSizeMode.Fixed
                    tabControl.Multiline = True
                Else
                    tabControl.SizeMode = TabSizeMode.Normal
                    ' A plain tab control switches to multiple rows only when it has more than
                    ' four tabs. An existing Multiline setting is never turned off.
                    If tabControl.TabCount > 4 Then
                        tabControl.Multiline = True
                    End If
                End If
                tabControl.Padding = New Point(Math.Max(12, tabControl.Padding.X),
                                               Math.Max(6, tabControl.Padding.Y))
                If TypeOf tabControl Is FuturisticTabControl Then
                    ' Fixed-size tabs are given at least 104x34 so their labels have room.
                    tabControl.ItemSize = New Size(Math.Max(104, tabControl.ItemSize.Width),
                                                   Math.Max(34, tabControl.ItemSize.Height))
                End If
            End If

            Dim tableLayout = TryCast(control, TableLayoutPanel)
            If tableLayout IsNot Nothing Then
                ' Only the two known Tag values change scrolling; any other Tag leaves AutoScroll
                ' as designed.
                Dim scrollPolicy = Convert.ToString(tableLayout.Tag, Globalization.CultureInfo.InvariantCulture)
                If String.Equals(scrollPolicy, "PreserveNoAutoScroll", StringComparison.OrdinalIgnoreCase) Then
                    tableLayout.AutoScroll = False
                ElseIf String.Equals(scrollPolicy, "EnableAdaptiveAutoScroll", StringComparison.OrdinalIgnoreCase) Then
                    tableLayout.AutoScroll = True
                    tableLayout.AutoScrollMargin = New Size(Math.Max(16, tableLayout.AutoScrollMargin.Width),
                                                            Math.Max(16, tableLayout.AutoScrollMargin.Height))
                End If
            End If

            Dim flowLayout = TryCast(control, FlowLayoutPanel)
            If flowLayout IsNot Nothing Then
                ' Horizontal flows wrap and vertical flows do not. In both cases scrolling is on
                ' only when the panel is dock-filled and not auto-sized.
                If flowLayout.FlowDirection = FlowDirection.LeftToRight OrElse flowLayout.FlowDirection = FlowDirection.RightToLeft Then
                    flowLayout.WrapContents = True
                    flowLayout.AutoScroll = flowLayout.Dock = DockStyle.Fill AndAlso Not flowLayout.AutoSize
                Else
                    flowLayout.WrapContents = False
                    flowLayout.AutoScroll = flowLayout.Dock = DockStyle.Fill AndAlso Not flowLayout.AutoSize
                End If
            End If

            Dim labelControl = TryCast(control, Label)
            ' Auto-sized labels grow to fit their text, so only fixed-size labels need an
            ' ellipsis.
            If labelControl IsNot Nothing AndAlso Not labelControl.AutoSize Then
                labelControl.AutoEllipsis = True
            End If

            If TypeOf control Is TextBox OrElse TypeOf control Is ComboBox OrElse TypeOf control Is NumericUpDown Then
                ' The 96x34 minimum is larger than the 32-pixel height set during theming, and
                ' Math.Max keeps the larger value.
                control.MinimumSize = New Size(Math.Max(96, control.MinimumSize.Width),
                                               Math.Max(34, control.MinimumSize.Height))
                control.Margin = New Padding(Math.Max(5, control.Margin.Left),
                                             Math.Max(5, control.Margin.Top),
                                             Math.Max(5, control.Margin.Right),
                                             Math.Max(5, control.Margin.Bottom))

                Dim comboControl = TryCast(control, ComboBox)
                If comboControl IsNot Nothing Then
                    ' The combo box height can then be any pixel value instead of snapping to
                    ' whole items.
                    comboControl.IntegralHeight = False
                End If
            End If

            Dim listViewControl = TryCast(control, ListView)
            If listViewControl IsNot Nothing Then
                ' The selection stays highlighted when focus leaves the list.
                listViewControl.HideSelection = False
                listViewControl.FullRowSelect = True
                listViewControl.BorderStyle = BorderStyle.FixedSingle
                listViewControl.Margin = New Padding(Math.Max(4, listViewControl.Margin.Left),
                                                     Math.Max(4, listViewControl.Margin.Top),
                                                     Math.Max(4, listViewControl.Margin.Right),
                                                     Math.Max(4, listViewControl.Margin.Bottom))
            End If

            Dim listBoxControl = TryCast(control, ListBox)
            If listBoxControl IsNot Nothing Then
                ' The list box height can then be any pixel value instead of snapping to whole
                ' items.
                listBoxControl.IntegralHeight = False
                listBoxControl.BorderStyle = BorderStyle.FixedSingle
            End If

            Dim checkedListBoxControl = TryCast(control, CheckedListBox)
            If checkedListBoxControl IsNot Nothing Then
                checkedListBoxControl.IntegralHeight = False
                checkedListBoxControl.BorderStyle = BorderStyle.FixedSingle
            End If

            Dim pictureControl = TryCast(control, PictureBox)
            If pictureControl IsNot Nothing Then
                ' Picture boxes get at least 6 pixels of margin on each side.
                pictureControl.Margin = New Padding(Math.Max(6, pictureControl.Margin.Left),
                                                    Math.Max(6, pictureControl.Margin.Top),
                                                    Math.Max(6, pictureControl.Margin.Right),
                                                    Math.Max(6, pictureControl.Margin.Bottom))
            End If

            Dim groupControl = TryCast(control, GroupBox)
            If groupControl IsNot Nothing Then
                ' The top padding is 12, larger than the other sides, so content stays below the
                ' group caption.
                groupControl.Padding = New Padding(Math.Max(10, groupControl.Padding.Left),
                                                   Math.Max(12, groupControl.Padding.Top),
                                                   Math.Max(10, groupControl.Padding.Right),
                                                   Math.Max(10, groupControl.Padding.Bottom))
            End If

            ' The method recurses so that nested containers are normalized too.
            If control.HasChildren Then
                NormalizeResponsiveControls(control.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Configures the global chrome for the application shell.
    ''' </summary>
    ''' <param name="menuStrip">Primary menu strip.</param>
    ''' <param name="toolStrip">Primary utility toolbar.</param>
    ''' <param name="statusStrip">Bottom status strip.</param>
    Public Shared Sub ConfigureMainChrome(menuStrip As MenuStrip, toolStrip As ToolStrip, statusStrip As StatusStrip)
        ' The menu strip uses this renderer instance; the toolbar and status strip each get their
        ' own new instance.
        Dim renderer As New FuturisticToolStripRenderer()

        If menuStrip IsNot Nothing Then
            menuStrip.Renderer = renderer
            menuStrip.BackColor = Color.FromArgb(14, 18, 30)
            menuStrip.ForeColor = Color.FromArgb(235, 242, 255)
            menuStrip.CanOverflow = True
            menuStrip.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
        End If

        If toolStrip IsNot Nothing Then
            toolStrip.Renderer = New FuturisticToolStripRenderer()
            toolStrip.BackColor = Color.FromArgb(14, 18, 30)
            toolStrip.ForeColor = Color.FromArgb(235, 242, 255)
            toolStrip.CanOverflow = True
            toolStrip.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            ' Every item except separators may move into the overflow menu when the strip is too
            ' narrow; separators keep their own setting.
            For Each item As ToolStripItem In toolStrip.Items
                If Not TypeOf item Is ToolStripSeparator Then
                    item.Overflow = ToolStripItemOverflow.AsNeeded
                End If
            Next
        End If

        ' The status strip only gets a renderer and colors, without overflow settings.
        If statusStrip IsNot Nothing Then
            statusStrip.Renderer = New FuturisticToolStripRenderer()
            statusStrip.BackColor = Color.FromArgb(11, 15, 25)
            statusStrip.ForeColor = Color.FromArgb(205, 220, 245)
        End If
    End Sub

    ''' <summary>
    ''' Aligns the futuristic buttons with reduced motion settings.
    ''' </summary>
    Public Shared Sub ConfigureMotion(rootControl As Control, reducedMotion As Boolean)
        ' A null root is ignored.
        If rootControl Is Nothing Then
            Return
        End If

        ApplyMotionRecursive(rootControl, reducedMotion)
    End Sub

    Private Shared Sub ApplyMotionRecursive(control As Control, reducedMotion As Boolean)
        Dim futuristicButton = TryCast(control, FuturisticButton)
        If futuristicButton IsNot Nothing Then
            ' Reduced motion sets a glow strength of 28 instead of 104.
            futuristicButton.GlowStrength = If(reducedMotion, 28, 104)
        End If

        ' Unlike ApplyToControls, this also visits the root itself, so a root that is a
        ' FuturisticButton is configured too.
        For Each child As Control In control.Controls
            ApplyMotionRecursive(child, reducedMotion)
        Next
    End Sub
End Class
