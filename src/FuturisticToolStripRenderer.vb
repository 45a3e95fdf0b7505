' Restyles ToolStrip and menu painting by giving ToolStripProfessionalRenderer a colour table for
' borders, drop-down background, image margin and separators. It also overrides the strip
' background, menu item, button and text steps with its own fills. The base renderer still draws
' whatever is not overridden, using the table, and colours the table leaves out keep their
' ProfessionalColorTable values.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

''' <summary>
''' Applies the dark futuristic shell palette to command strips and menus while
''' preserving WinForms keyboard/accessibility behavior.
''' </summary>
Public Class FuturisticToolStripRenderer
    Inherits ToolStripProfessionalRenderer

    Public Sub New()
        MyBase.New(New FuturisticColorTable())
        ' Turns off the base renderer's rounded strip corners.
        RoundedEdges = False
    End Sub

    Private NotInheritable Class FuturisticColorTable
        Inherits ProfessionalColorTable

        Public Overrides ReadOnly Property MenuItemBorder As Color
            Get
                Return Color.FromArgb(66, 108, 160)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuBorder As Color
            Get
                Return Color.FromArgb(50, 72, 109)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
            Get
                Return Color.FromArgb(18, 22, 33)
            End Get
        End Property

        ''' <summary>
        ''' All three image-margin stops match the drop-down background, giving a flat margin.
        ''' </summary>
        Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
            Get
                Return Color.FromArgb(18, 22, 33)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
            Get
                Return Color.FromArgb(18, 22, 33)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
            Get
                Return Color.FromArgb(18, 22, 33)
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorDark As Color
            Get
                Return Color.FromArgb(52, 66, 92)
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorLight As Color
            Get
                Return Color.FromArgb(30, 39, 57)
            End Get
        End Property
    End Class

    Protected Overrides Sub OnRenderToolStripBackground(e As ToolStripRenderEventArgs)
        ' Fills the strip area with a vertical gradient and draws a 1px line along its bottom row.
        Dim areaRect As Rectangle = e.AffectedBounds
        Using brush As New LinearGradientBrush(areaRect, Color.FromArgb(21, 27, 43), Color.FromArgb(13, 17, 28), LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(brush, areaRect)
        End Using

        Using borderPen As New Pen(Color.FromArgb(52, 80, 122))
            e.Graphics.DrawLine(borderPen, areaRect.Left, areaRect.Bottom - 1, areaRect.Right, areaRect.Bottom - 1)
        End Using
    End Sub

    Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
        Dim fillRect As New Rectangle(Point.Empty, e.Item.Size)
        ' AndAlso binds tighter than OrElse, so an item is highlighted when selected, or when it
        ' is a menu item with its drop-down open. TypeOf is tested before DirectCast so the cast
        ' only runs on menu items. The base method isn't called, so these fills replace the
        ' default ones.
        If e.Item.Selected OrElse TypeOf e.Item Is ToolStripMenuItem AndAlso DirectCast(e.Item, ToolStripMenuItem).DropDown.Visible Then
            Using brush As New LinearGradientBrush(fillRect, Color.FromArgb(29, 102, 178), Color.FromArgb(64, 38, 129), LinearGradientMode.Horizontal)
                e.Graphics.FillRectangle(brush, fillRect)
            End Using
        Else
            Using brush As New SolidBrush(Color.FromArgb(20, 24, 35))
                e.Graphics.FillRectangle(brush, fillRect)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnRenderItemText(e As ToolStripItemTextRenderEventArgs)
        If e.Item.Enabled Then
            ' Only the colour is chosen here, and the base call draws the text; disabled items
            ' stay grey even when selected.
            e.TextColor = If(e.Item.Selected, Color.White, Color.FromArgb(224, 234, 250))
        Else
            e.TextColor = Color.FromArgb(104, 116, 138)
        End If
        MyBase.OnRenderItemText(e)
    End Sub

    Protected Overrides Sub OnRenderButtonBackground(e As ToolStripItemRenderEventArgs)
        ' The fill is inset 1px: for a 24px-wide item it covers x 1 to 22, and the border drawn on
        ' the same rectangle reaches x 23, the last column.
        Dim fillRect = New Rectangle(1, 1, Math.Max(1, e.Item.Width - 2), Math.Max(1, e.Item.Height - 2))
        ' Only selected items and checked ToolStripButtons get a background; otherwise nothing is
        ' painted and the strip gradient shows through.
        If e.Item.Selected OrElse (TypeOf e.Item Is ToolStripButton AndAlso DirectCast(e.Item, ToolStripButton).Checked) Then
            Using brush As New LinearGradientBrush(fillRect, Color.FromArgb(35, 106, 180), Color.FromArgb(55, 43, 122), LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, fillRect)
            End Using
            Using pen As New Pen(Color.FromArgb(78, 205, 255))
                e.Graphics.DrawRectangle(pen, fillRect)
            End Using
        End If
    End Sub
End Class
