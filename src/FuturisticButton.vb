' Paints a WinForms Button entirely by itself, while click, keyboard and default-button handling
' stay with the base class. The mouse, enabled and NotifyDefault overrides only update the hover,
' press and default flags and call Invalidate. OnPaint reads those flags together with Role,
' CornerRadius, GlowStrength and ShortcutText and draws layers in a fixed order: shadow, gradient
' fill, glow, border, edge lines and hover highlight, then icon and text through DrawContent, then
' the default and focus rectangles. ResolvePalette maps the role to four colours on each paint,
' and CreateRoundedRectangle supplies each rounded outline and is also called by
' FuturisticCardPanel.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Reusable custom-painted glass button for desktop command actions.
''' Keeps hit-testing native button behavior while replacing stock chrome
''' with gradients, glow, rounded geometry and clear focus feedback.
''' </summary>
Public Class FuturisticButton
    Inherits Button

    ''' <summary>
    ''' Hover and press flags are set by the mouse overrides and read only in OnPaint, where the
    ''' disabled state overrides both.
    ''' </summary>
    Private _hovered As Boolean
    Private _pressed As Boolean
    ''' <summary>
    ''' Secondary matches no Case in ResolvePalette, so the default role gets the Case Else palette.
    ''' </summary>
    Private _role As FuturisticButtonRole = FuturisticButtonRole.Secondary
    ''' <summary>
    ''' Radius in pixels for the rounded outlines and the inset of the edge lines. The setter keeps
    ''' it within 2 to 24, and CreateRoundedRectangle further bounds it to half the shorter side.
    ''' </summary>
    Private _cornerRadius As Single = 14.0F
    ''' <summary>
    ''' Alpha of the hover/focus glow pen; the 0 to 180 clamp keeps it a valid alpha, and 0 turns
    ''' the glow off.
    ''' </summary>
    Private _glowStrength As Integer = 104
    ''' <summary>
    ''' Hint drawn right-aligned by DrawContent; never Nothing, because the setter maps Nothing to
    ''' an empty string.
    ''' </summary>
    Private _shortcutText As String = String.Empty
    ''' <summary>
    ''' Set through NotifyDefault; enables the inner default-button rectangle in OnPaint.
    ''' </summary>
    Private _defaultButton As Boolean

    <DefaultValue(GetType(FuturisticButtonRole), "Secondary")>
    Public Property Role As FuturisticButtonRole
        Get
            Return _role
        End Get
        Set(value As FuturisticButtonRole)
            ' Repaints only on a real change, unlike the other setters, which invalidate on every
            ' assignment.
            If _role <> value Then
                _role = value
                Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(14.0F)>
    Public Property CornerRadius As Single
        Get
            Return _cornerRadius
        End Get
        Set(value As Single)
            ' Out-of-range values are clamped rather than rejected, e.g. 30 becomes 24 and 0
            ' becomes 2.
            _cornerRadius = Math.Clamp(value, 2.0F, 24.0F)
            Invalidate()
        End Set
    End Property

    <DefaultValue(104)>
    Public Property GlowStrength As Integer
        Get
            Return _glowStrength
        End Get
        Set(value As Integer)
            _glowStrength = Math.Clamp(value, 0, 180)
            Invalidate()
        End Set
    End Property

    <DefaultValue("")>
    Public Property ShortcutText As String
        Get
            Return _shortcutText
        End Get
        Set(value As String)
            _shortcutText = If(value, String.Empty)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Flat style, zero border and transparent mouse-over/down colours stop the base Button from
    ''' adding its own chrome or tints. UserPaint with double buffering sends all drawing to
    ''' OnPaint, and ResizeRedraw repaints on each resize because every shape depends on ClientSize.
    ''' </summary>
    Public Sub New()
        FlatStyle = FlatStyle.Flat
        FlatAppearance.BorderSize = 0
        UseVisualStyleBackColor = False
        BackColor = Color.FromArgb(31, 38, 52)
        ForeColor = Color.FromArgb(236, 242, 255)
        Font = New Font("Segoe UI Semibold", 9.5F, FontStyle.Bold, GraphicsUnit.Point)
        Cursor = Cursors.Hand
        AutoEllipsis = True
        TabStop = True
        MinimumSize = New Size(82, 48)
        Margin = New Padding(6, 5, 6, 5)
        Padding = New Padding(16, 7, 16, 7)
        AccessibleRole = AccessibleRole.PushButton
        TextImageRelation = TextImageRelation.ImageBeforeText
        FlatAppearance.MouseDownBackColor = Color.Transparent
        FlatAppearance.MouseOverBackColor = Color.Transparent
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        _hovered = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    ''' <summary>
    ''' Leaving the control also clears the press flag, so dragging off with the mouse held drops
    ''' the pressed look.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        _hovered = False
        _pressed = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseDown(mevent As MouseEventArgs)
        ' Only the left button sets the pressed look, but every mouse-up clears it in OnMouseUp.
        If mevent.Button = MouseButtons.Left Then _pressed = True
        Invalidate()
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnMouseUp(mevent As MouseEventArgs)
        _pressed = False
        Invalidate()
        MyBase.OnMouseUp(mevent)
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        Invalidate()
    End Sub

    ''' <summary>
    ''' The containing form calls this when the button becomes or stops being its default button;
    ''' the flag drives the default rectangle in OnPaint.
    ''' </summary>
    Public Overrides Sub NotifyDefault(value As Boolean)
        _defaultButton = value
        MyBase.NotifyDefault(value)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
        Dim graphics As Graphics = pevent.Graphics
        graphics.SmoothingMode = SmoothingMode.AntiAlias
        graphics.PixelOffsetMode = PixelOffsetMode.HighQuality
        ' Inset by half a pixel and shrunk by one, so 1px anti-aliased lines fall on pixel centres
        ' inside the client area; a 120x48 button gives (0.5, 0.5, 119, 47). The Max keeps the
        ' size positive on a zero-sized control.
        Dim rect As New RectangleF(0.5F, 0.5F, Math.Max(1.0F, ClientSize.Width - 1.0F), Math.Max(1.0F, ClientSize.Height - 1.0F))

        Using path As GraphicsPath = CreateRoundedRectangle(rect, _cornerRadius)
            ' The palette is resolved on each paint, so a Role change needs only Invalidate.
            Dim palette = ResolvePalette()

            ' Soft drop shadow keeps buttons readable on grouped dark headers.
            If Enabled Then
                ' The shadow is the same outline moved 2px down. The opaque fill drawn next covers
                ' most of it, leaving a dark band mainly around the lower rounded corners, and the
                ' part past the bottom edge is clipped.
                Dim shadowRect As RectangleF = rect
                shadowRect.Offset(0.0F, 2.0F)
                Using shadowPath As GraphicsPath = CreateRoundedRectangle(shadowRect, _cornerRadius)
                    Using shadowBrush As New SolidBrush(Color.FromArgb(46, 0, 0, 0))
                        graphics.FillPath(shadowBrush, shadowPath)
                    End Using
                End Using
            End If

            Dim topTone As Color = palette.TopTone
            Dim bottomTone As Color = palette.BottomTone
            Dim borderTone As Color = palette.BorderTone

            ' Precedence is disabled, then pressed, then hovered: a disabled button ignores the
            ' mouse flags and uses fixed grey tones, and pressing while hovered darkens instead of
            ' brightening. The top tone shifts more than the bottom one in both cases.
            If Not Enabled Then
                topTone = Color.FromArgb(44, 47, 55)
                bottomTone = Color.FromArgb(34, 36, 43)
                borderTone = Color.FromArgb(66, 70, 82)
            ElseIf _pressed Then
                topTone = Darken(topTone, 22)
                bottomTone = Darken(bottomTone, 12)
            ElseIf _hovered Then
                topTone = Brighten(topTone, 20)
                bottomTone = Brighten(bottomTone, 10)
            End If

            Using backgroundBrush As New LinearGradientBrush(rect, topTone, bottomTone, LinearGradientMode.Vertical)
                graphics.FillPath(backgroundBrush, path)
            End Using

            ' The glow is a 3px pen centred on the outline, so half its width lies outside the
            ' shape. It shows on hover or focus and is skipped when GlowStrength is 0.
            If Enabled AndAlso (_hovered OrElse Focused) AndAlso _glowStrength > 0 Then
                Using glowPen As New Pen(Color.FromArgb(_glowStrength, palette.GlowTone), 3.0F)
                    graphics.DrawPath(glowPen, path)
                End Using
            End If

            ' The border is drawn after the glow so the 1px line stays crisp on top of it.
            Using borderPen As New Pen(borderTone, 1.0F)
                graphics.DrawPath(borderPen, path)
            End Using

            If Enabled Then
                Using topLightPen As New Pen(Color.FromArgb(42, Color.White), 1.0F)
                    ' Both horizontal edge lines start and end CornerRadius in from the sides, so
                    ' they stop where the corner arcs begin.
                    graphics.DrawLine(topLightPen, rect.Left + _cornerRadius, rect.Top + 2.0F, rect.Right - _cornerRadius, rect.Top + 2.0F)
                End Using
            End If

            If Enabled Then
                Using accentPen As New Pen(Color.FromArgb(190, palette.GlowTone), 2.0F)
                    ' Vertical accent 3px in from the left edge, spanning between the corner arcs;
                    ' with height 48 and radius 14 it runs from y 14.5 to 33.5.
                    graphics.DrawLine(accentPen, rect.Left + 3.0F, rect.Top + _cornerRadius, rect.Left + 3.0F, rect.Bottom - _cornerRadius)
                End Using
            End If

            If Enabled Then
                ' The bottom line is dimmer while pressed (alpha 160 against 220) and thicker when
                ' focused or hovered (2.2px against 1.35px).
                Using lowerGlowPen As New Pen(Color.FromArgb(If(_pressed, 160, 220), palette.GlowTone), If(Focused OrElse _hovered, 2.2F, 1.35F))
                    graphics.DrawLine(lowerGlowPen, rect.Left + _cornerRadius, rect.Bottom - 2.0F, rect.Right - _cornerRadius, rect.Bottom - 2.0F)
                End Using
            End If

            ' Inner highlight sells the "liquid glass" look for dark UI.
            If Enabled AndAlso _hovered Then
                ' The highlight covers the top 42% of the face, inset 2px; for a 47px-high rect
                ' that is about 19.7px. Its radius is 2 less than the outer one but at least 2, so
                ' its corners sit inside the outer arcs.
                Dim highlightRect As New RectangleF(rect.X + 2.0F, rect.Y + 2.0F, Math.Max(1.0F, rect.Width - 4.0F), Math.Max(1.0F, rect.Height * 0.42F))
                Using highlightPath As GraphicsPath = CreateRoundedRectangle(highlightRect, Math.Max(2.0F, _cornerRadius - 2.0F))
                    Using highlightBrush As New LinearGradientBrush(highlightRect, Color.FromArgb(42, Color.White), Color.FromArgb(0, Color.White), LinearGradientMode.Vertical)
                        graphics.FillPath(highlightBrush, highlightPath)
                    End Using
                End Using
            End If
        End Using

        ' Content is drawn after the background layers and before the default and focus
        ' rectangles, so those outlines sit above the text.
        DrawContent(graphics)

        ' The default indicator is a square-cornered rectangle 3px inside the client area; a
        ' 120x48 button gives (3, 3, 114, 42).
        If _defaultButton AndAlso Enabled Then
            Dim defaultRect = ClientRectangle
            defaultRect.Inflate(-3, -3)
            Using defaultPen As New Pen(Color.FromArgb(135, 112, 224, 255), 1.0F)
                graphics.DrawRectangle(defaultPen, defaultRect)
            End Using
        End If

        ' ShowFocusCues follows the window's keyboard-cue state, so the dotted rectangle can be
        ' hidden while the glow still marks focus.
        If Focused AndAlso ShowFocusCues Then
            Dim focusRect = ClientRectangle
            focusRect.Inflate(-6, -6)
            ControlPaint.DrawFocusRectangle(graphics, focusRect, Color.FromArgb(150, 225, 255), Color.Transparent)
        End If
    End Sub

    ''' <summary>
    ''' Lays out icon, shortcut and label inside the client area minus 10px horizontally and 5px
    ''' vertically; a 120x48 button starts with (10, 5, 100, 38). Each placed element narrows the
    ''' rectangle left for the label.
    ''' </summary>
    Private Sub DrawContent(graphics As Graphics)
        Dim contentRect = ClientRectangle
        contentRect.Inflate(-10, -5)
        Dim contentColor = If(Enabled, ForeColor, Color.FromArgb(130, 136, 150))
        ' NoPrefix draws '&' literally instead of as an underlined access key, and EndEllipsis
        ' trims labels that don't fit.
        Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix

        ' Only MiddleLeft and MiddleRight are honoured; every other TextAlign centres
        ' horizontally, and vertical centring always applies.
        If TextAlign = ContentAlignment.MiddleLeft Then
            flags = flags Or TextFormatFlags.Left
        ElseIf TextAlign = ContentAlignment.MiddleRight Then
            flags = flags Or TextFormatFlags.Right
        Else
            flags = flags Or TextFormatFlags.HorizontalCenter
        End If

        If Image IsNot Nothing Then
            ' Each icon side is capped on its own at the content height minus 4, but never below
            ' 16; with content height 38, a 48x48 image is drawn 34x34 and a 16x16 image stays
            ' 16x16.
            Dim imageWidth = Math.Min(Image.Width, Math.Max(16, contentRect.Height - 4))
            Dim imageHeight = Math.Min(Image.Height, Math.Max(16, contentRect.Height - 4))
            Dim iconX = contentRect.Left
            Dim iconY = contentRect.Top + Math.Max(0, (contentRect.Height - imageHeight) \ 2)
            graphics.DrawImage(Image, New Rectangle(iconX, iconY, imageWidth, imageHeight))
            ' The label starts 8px right of the icon, ends 10px before the client edge and is
            ' forced left-aligned; with a 34px icon on a 120px button it gets x 52 and width 58.
            contentRect.X = iconX + imageWidth + 8
            contentRect.Width = Math.Max(1, ClientSize.Width - contentRect.X - 10)
            flags = (flags And Not (TextFormatFlags.HorizontalCenter Or TextFormatFlags.Right)) Or TextFormatFlags.Left
        End If

        If Not String.IsNullOrWhiteSpace(_shortcutText) Then
            Dim shortcutSize = TextRenderer.MeasureText(_shortcutText, Font)
            ' The shortcut is right-aligned against the current content edge at full content
            ' height. The label then loses the shortcut width plus a 10px gap and is forced
            ' left-aligned so it cannot run under the hint, and the Max keeps its width at least
            ' 1.
            Dim shortcutRect As New Rectangle(contentRect.Right - shortcutSize.Width, contentRect.Top, shortcutSize.Width, contentRect.Height)
            TextRenderer.DrawText(graphics, _shortcutText, Font, shortcutRect, Color.FromArgb(155, 177, 210), TextFormatFlags.Right Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix)
            contentRect.Width = Math.Max(1, contentRect.Width - shortcutSize.Width - 10)
            flags = (flags And Not (TextFormatFlags.HorizontalCenter Or TextFormatFlags.Right)) Or TextFormatFlags.Left
        End If

        TextRenderer.DrawText(graphics, Text, Font, contentRect, contentColor, flags)
    End Sub

    ''' <summary>
    ''' Returns top, bottom, border and glow colours for the role; Secondary, and any value not
    ''' listed, fall to Case Else.
    ''' </summary>
    Private Function ResolvePalette() As ButtonPalette
        Select Case _role
            Case FuturisticButtonRole.Primary
                Return New ButtonPalette(Color.FromArgb(31, 111, 210), Color.FromArgb(63, 48, 142), Color.FromArgb(96, 213, 255), Color.FromArgb(72, 207, 255))
            Case FuturisticButtonRole.Success
                Return New ButtonPalette(Color.FromArgb(24, 123, 111), Color.FromArgb(25, 77, 88), Color.FromArgb(79, 225, 190), Color.FromArgb(73, 236, 203))
            Case FuturisticButtonRole.Danger
                Return New ButtonPalette(Color.FromArgb(159, 48, 82), Color.FromArgb(91, 31, 69), Color.FromArgb(255, 107, 144), Color.FromArgb(255, 94, 148))
            Case FuturisticButtonRole.Neutral
                Return New ButtonPalette(Color.FromArgb(47, 53, 67), Color.FromArgb(31, 35, 47), Color.FromArgb(97, 111, 145), Color.FromArgb(126, 157, 214))
            Case Else
                Return New ButtonPalette(Color.FromArgb(42, 57, 86), Color.FromArgb(33, 37, 56), Color.FromArgb(78, 108, 159), Color.FromArgb(86, 211, 255))
        End Select
    End Function

    ''' <summary>
    ''' Read-only holder for the four role colours returned by ResolvePalette.
    ''' </summary>
    Private NotInheritable Class ButtonPalette
        Public ReadOnly TopTone As Color
        Public ReadOnly BottomTone As Color
        Public ReadOnly BorderTone As Color
        Public ReadOnly GlowTone As Color

        Public Sub New(topTone As Color, bottomTone As Color, borderTone As Color, glowTone As Color)
            Me.TopTone = topTone
            Me.BottomTone = bottomTone
            Me.BorderTone = borderTone
            Me.GlowTone = glowTone
        End Sub
    End Class

    ''' <summary>
    ''' Adds amount to each RGB channel and clamps to 0..255, keeping alpha; (96, 213, 255)
    ''' brightened by 20 gives (116, 233, 255). Darken passes a negative amount.
    ''' </summary>
    Private Shared Function Brighten(inputTone As Color, amount As Integer) As Color
        Return Color.FromArgb(inputTone.A, Math.Clamp(inputTone.R + amount, 0, 255), Math.Clamp(inputTone.G + amount, 0, 255), Math.Clamp(inputTone.B + amount, 0, 255))
    End Function

    Private Shared Function Darken(inputTone As Color, amount As Integer) As Color
        Return Brighten(inputTone, -amount)
    End Function

    ''' <summary>
    ''' Builds a closed outline clockwise from the top-left arc. AddArc joins each arc to the
    ''' previous one with a straight edge, and CloseFigure adds the left side. The caller owns the
    ''' returned path and must dispose it.
    ''' </summary>
    Friend Shared Function CreateRoundedRectangle(rectangle As RectangleF, radius As Single) As GraphicsPath
        Dim path As New GraphicsPath()
        ' The radius is held between 1 and half the shorter side, so a short shape becomes a pill:
        ' a 119x19 rect with radius 14 uses 9.5. The Max on the diameter keeps the arcs non-empty.
        Dim boundedRadius As Single = Math.Min(Math.Max(1.0F, radius), Math.Min(rectangle.Width, rectangle.Height) / 2.0F)
        Dim diameter As Single = Math.Max(1.0F, boundedRadius * 2.0F)
        Dim arc As New RectangleF(rectangle.X, rectangle.Y, diameter, diameter)

        path.AddArc(arc, 180.0F, 90.0F)
        arc.X = rectangle.Right - diameter
        path.AddArc(arc, 270.0F, 90.0F)
        arc.Y = rectangle.Bottom - diameter
        path.AddArc(arc, 0.0F, 90.0F)
        arc.X = rectangle.Left
        path.AddArc(arc, 90.0F, 90.0F)
        path.CloseFigure()

        Return path
    End Function
End Class
