Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Lightweight rounded panel used by the studio shell for command groups,
''' workspace cards and status surfaces. It paints its own rounded surface on a
''' transparent back color so native WinForms controls can sit on top without losing their behavior.
''' </summary>
Public Class FuturisticCardPanel
    Inherits Panel

    Public Sub New()
        BackColor = Color.Transparent
        ' One pixel of padding keeps docked children off the painted border.
        Padding = New Padding(1)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.SupportsTransparentBackColor Or
                 ControlStyles.ResizeRedraw Or
                 ControlStyles.UserPaint Or
                 ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' All surface painting happens here rather than in OnPaint, so child controls draw over it.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' Uses the same half-pixel inset as the buttons so the 1px border is not clipped. The
        ' corner radius is fixed at 12.
        Dim rect As New RectangleF(0.5F, 0.5F, Math.Max(1.0F, ClientSize.Width - 1.0F), Math.Max(1.0F, ClientSize.Height - 1.0F))
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Using path As GraphicsPath = FuturisticButton.CreateRoundedRectangle(rect, 12.0F)
            Using fillBrush As New LinearGradientBrush(rect, Color.FromArgb(28, 34, 50), Color.FromArgb(20, 23, 35), LinearGradientMode.Vertical)
                e.Graphics.FillPath(fillBrush, path)
            End Using

            Using borderPen As New Pen(Color.FromArgb(68, 89, 133), 1.0F)
                e.Graphics.DrawPath(borderPen, path)
            End Using
        End Using
    End Sub
End Class
