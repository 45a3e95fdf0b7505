' Owner-draws a multiline tab strip whose tabs all share one fixed ItemSize, recomputed from the
' control width, DPI and the widest page title. Size, font and page-added events, plus the public
' RefreshAdaptiveMetrics, all lead into UpdateAdaptiveTabMetrics, which writes ItemSize only when
' it differs. OnDrawItem then paints each tab inside the rectangle the base control lays out for
' it.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Owner-drawn rounded tab strip with adaptive item sizing. Tab widths adapt
''' to the available width so the application remains usable when the form
''' is resized across different screen widths.
''' </summary>
Public Class FuturisticTabControl
    Inherits TabControl

    ''' <summary>
    ''' Stops a nested call from recomputing while an outer one is still assigning SizeMode and
    ''' ItemSize.
    ''' </summary>
    Private _updatingMetrics As Boolean

    ''' <summary>
    ''' OwnerDrawFixed sends every tab through OnDrawItem, and Fixed sizing gives every tab the
    ''' ItemSize that UpdateAdaptiveTabMetrics sets.
    ''' </summary>
    Public Sub New()
        DrawMode = TabDrawMode.OwnerDrawFixed
        Alignment = TabAlignment.Top
        Multiline = True
        SizeMode = TabSizeMode.Fixed
        ItemSize = New Size(118, 40)
        Padding = New Point(13, 6)
        HotTrack = True
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        UpdateAdaptiveTabMetrics()
        Invalidate()
    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        UpdateAdaptiveTabMetrics()
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        MyBase.OnFontChanged(e)
        UpdateAdaptiveTabMetrics()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Lets callers recompute sizes after changes the overrides don't observe, such as a page's
    ''' Text.
    ''' </summary>
    Public Sub RefreshAdaptiveMetrics()
        UpdateAdaptiveTabMetrics()
    End Sub

    Private Sub UpdateAdaptiveTabMetrics()
        If _updatingMetrics OrElse TabCount <= 0 OrElse ClientSize.Width <= 0 Then Return

        _updatingMetrics = True
        Try
            SizeMode = TabSizeMode.Fixed

            ' Pixel values scale with DPI but never drop below their 96-DPI size. CInt rounds half
            ' to even, so at 144 DPI the 3px gap becomes 4 and the 78px minimum becomes 117.
            Dim scale As Single = Math.Max(1.0F, DeviceDpi / 96.0F)
            Dim horizontalMargin As Integer = Math.Max(8, CInt(12.0F * scale))
            Dim interTabGap As Integer = Math.Max(2, CInt(3.0F * scale))
            Dim usableWidth As Integer = Math.Max(1, ClientSize.Width - horizontalMargin)
            Dim minimumTabWidth As Integer = Math.Max(72, CInt(78.0F * scale))

            For Each page As TabPage In TabPages
                ' The minimum width grows to fit the widest title plus padding, so one long title
                ' widens every tab.
                Dim labelWidth As Integer = TextRenderer.MeasureText(page.Text, Font).Width + Math.Max(20, CInt(26.0F * scale))
                minimumTabWidth = Math.Max(minimumTabWidth, labelWidth)
            Next

            Dim maximumTabWidth As Integer = Math.Max(minimumTabWidth, CInt(196.0F * scale))
            ' tabsPerLine counts how many minimum-width tabs with gaps fit. targetRows is the
            ' smallest of 4, TabCount and that count, and the usable width is split into that many
            ' slots, kept between the minimum and maximum widths. At 96 DPI, width 800 and six
            ' short titles: usable 788, tabsPerLine 9, targetRows 4, width (788 - 9) \ 4 = 194,
            ' under the 196 cap.
            Dim tabsPerLine As Integer = Math.Max(1, (usableWidth + interTabGap) \ (minimumTabWidth + interTabGap))
            Dim targetRows As Integer = Math.Max(1, Math.Min(Math.Min(4, TabCount), tabsPerLine))
            Dim dynamicWidth As Integer = Math.Max(minimumTabWidth,
                                                  (usableWidth - Math.Max(0, targetRows - 1) * interTabGap) \ targetRows)
            dynamicWidth = Math.Min(dynamicWidth, maximumTabWidth)

            ' Height is at least 36px scaled, or 1.8 times the font height if larger; a 15px font
            ' gives 27, so 36 is used.
            Dim dynamicHeight As Integer = Math.Max(CInt(36.0F * scale), CInt(Math.Ceiling(Font.Height * 1.8R)))
            Dim desiredItemSize As New Size(dynamicWidth, dynamicHeight)
            ' Writing ItemSize only on change avoids a relayout when nothing moved.
            If ItemSize <> desiredItemSize Then
                ItemSize = desiredItemSize
            End If
        Finally
            _updatingMetrics = False
        End Try
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        If e.Index < 0 OrElse e.Index >= TabPages.Count Then Return

        Dim isSelected As Boolean = e.Index = SelectedIndex
        Dim rect As Rectangle = GetTabRect(e.Index)
        ' Each tab is inset 2px inside GetTabRect, leaving gaps between neighbours; rectangles
        ' left too small by the inset are skipped.
        rect.Inflate(-2, -2)
        If rect.Width <= 2 OrElse rect.Height <= 2 Then Return

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Dim topColor As Color = If(isSelected, Color.FromArgb(25, 116, 205), Color.FromArgb(38, 43, 58))
        Dim bottomColor As Color = If(isSelected, Color.FromArgb(76, 48, 154), Color.FromArgb(27, 31, 44))
        Using bg As New LinearGradientBrush(rect, topColor, bottomColor, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(bg, rect)
        End Using

        Using pen As New Pen(If(isSelected, Color.FromArgb(82, 218, 255), Color.FromArgb(66, 72, 92)), If(isSelected, 1.5F, 1.0F))
            ' Width and height minus 1 keep the outline's right and bottom lines on the filled
            ' area.
            e.Graphics.DrawRectangle(pen, rect.X, rect.Y, Math.Max(1, rect.Width - 1), Math.Max(1, rect.Height - 1))
        End Using

        If isSelected Then
            Using glowPen As New Pen(Color.FromArgb(103, 229, 255), 2.0F)
                e.Graphics.DrawLine(glowPen, rect.Left + 8, rect.Bottom - 2, rect.Right - 8, rect.Bottom - 2)
            End Using
        End If

        Dim textColor As Color = If(isSelected, Color.White, Color.FromArgb(198, 208, 228))
        TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, Font, rect, textColor,
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis)
    End Sub
End Class
