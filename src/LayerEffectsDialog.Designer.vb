Partial Class LayerEffectsDialog
  Inherits CommercialFormBase

  Friend WithEvents chkShadow As CheckBox
  Friend WithEvents nudShadowDistance As NumericUpDown
  Friend WithEvents nudShadowOpacity As NumericUpDown
  Friend WithEvents chkStroke As CheckBox
  Friend WithEvents nudStrokeWidth As NumericUpDown
  Friend WithEvents pnlStrokeColor As Panel
  Friend WithEvents btnOK As FuturisticButton
  Private WithEvents btnCancel As FuturisticButton

  Protected Overrides Sub Dispose(disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
    chkShadow = New CheckBox
    nudShadowDistance = New NumericUpDown
    nudShadowOpacity = New NumericUpDown
    chkStroke = New CheckBox
    nudStrokeWidth = New NumericUpDown
    pnlStrokeColor = New Panel
    btnOK = New FuturisticButton
    btnCancel = New FuturisticButton

    Dim effectsLayout As New TableLayoutPanel With {
      .Dock = DockStyle.Fill,
      .Padding = New Padding(18),
      .ColumnCount = 2,
      .RowCount = 7,
      .AutoScroll = True
    }
    With effectsLayout
      .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 62.0F))
      .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 38.0F))

      chkShadow.Text = "Enable drop shadow"
      chkShadow.Checked = True
      chkShadow.AutoSize = True
      .SetColumnSpan(chkShadow, 2)
      .Controls.Add(chkShadow, 0, 0)

      .Controls.Add(New Label With {.Text = "Shadow distance (px)", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 1)
      nudShadowDistance.Minimum = 0
      nudShadowDistance.Maximum = 64
      nudShadowDistance.Value = 10
      nudShadowDistance.Dock = DockStyle.Fill
      .Controls.Add(nudShadowDistance, 1, 1)

      .Controls.Add(New Label With {.Text = "Shadow opacity %", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 2)
      nudShadowOpacity.Minimum = 0
      nudShadowOpacity.Maximum = 100
      nudShadowOpacity.Value = 55
      nudShadowOpacity.Dock = DockStyle.Fill
      .Controls.Add(nudShadowOpacity, 1, 2)

      chkStroke.Text = "Enable outer stroke"
      chkStroke.Checked = False
      chkStroke.AutoSize = True
      chkStroke.Margin = New Padding(0, 14, 0, 3)
      .SetColumnSpan(chkStroke, 2)
      .Controls.Add(chkStroke, 0, 3)

      .Controls.Add(New Label With {.Text = "Stroke width (px)", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 4)
      nudStrokeWidth.Minimum = 1
      nudStrokeWidth.Maximum = 20
      nudStrokeWidth.Value = 3
      nudStrokeWidth.Dock = DockStyle.Fill
      .Controls.Add(nudStrokeWidth, 1, 4)

      .Controls.Add(New Label With {.Text = "Stroke color", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, 5)
      pnlStrokeColor.BackColor = Color.White
      pnlStrokeColor.BorderStyle = BorderStyle.FixedSingle
      pnlStrokeColor.Cursor = Cursors.Hand
      pnlStrokeColor.Height = 28
      pnlStrokeColor.Dock = DockStyle.Top
      .Controls.Add(pnlStrokeColor, 1, 5)

      Dim pnlBottom As New FlowLayoutPanel With {
        .Dock = DockStyle.Fill,
        .AutoSize = True,
        .FlowDirection = FlowDirection.RightToLeft,
        .Padding = New Padding(0, 14, 0, 0),
        .WrapContents = True
      }
      btnOK.Text = "Apply Effects"
      btnOK.AutoSize = True
      btnOK.DialogResult = DialogResult.OK
      btnOK.Role = FuturisticButtonRole.Primary
      btnCancel.Text = "Cancel"
      btnCancel.AutoSize = True
      btnCancel.DialogResult = DialogResult.Cancel
      pnlBottom.Controls.Add(btnCancel)
      pnlBottom.Controls.Add(btnOK)
      .SetColumnSpan(pnlBottom, 2)
      .Controls.Add(pnlBottom, 0, 6)
    End With

    AcceptButton = btnOK
    CancelButton = btnCancel
    AutoScaleDimensions = New SizeF(96.0F, 96.0F)
    AutoScaleMode = AutoScaleMode.Dpi
    KeyPreview = True
    BackColor = Color.FromArgb(10, 14, 25)
    ForeColor = Color.FromArgb(232, 239, 252)
    AutoValidate = AutoValidate.EnablePreventFocusChange
    AccessibleRole = AccessibleRole.Window
    AutoScroll = True
    AutoScrollMargin = New Size(28, 28)
    AutoScrollMinSize = New Size(416, 296)
    ClientSize = New Size(520, 360)
    MinimumSize = New Size(420, 300)
    Controls.Add(effectsLayout)
    Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
    FormBorderStyle = FormBorderStyle.Sizable
    HelpButton = False
    ShowInTaskbar = False
    SizeGripStyle = SizeGripStyle.Show
    DoubleBuffered = True
    ResizeRedraw = True
    MaximizeBox = False
    MinimizeBox = False
    ShowIcon = False
    StartPosition = FormStartPosition.CenterParent
    Text = "Layer Effects"
    RightToLeft = System.Windows.Forms.RightToLeft.No
    RightToLeftLayout = False
    FutureDesignerContract.FinalizeNineHundredTwentyNineMillionUltraHighResolutionDesigner(Me)
  End Sub

End Class
