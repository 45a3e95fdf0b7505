' Base form that sets up double-buffered painting, DPI auto-scaling, Escape-to-cancel and a
' default dark theme, and keeps layout in step with AdaptiveResolutionService. Theming runs once,
' on handle creation or load, whichever comes first, while registration runs on both. Load, show
' and resize-end reflow at once, and several window events also post one deferred reflow, with a
' flag keeping at most one pending.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Shared window contract used by the commercial product shell.
''' It standardizes double buffering, keyboard commands, accessible identity,
''' DPI-ready layout behavior, and centralized shell registration.
''' </summary>
Public Class CommercialFormBase
    Inherits Form

    ''' <summary>
    ''' Set by the first EnsureCommercialContract call so theme and role defaults apply once, though
    ''' handle creation and load both call it.
    ''' </summary>
    Private _commercialContractApplied As Boolean
    ''' <summary>
    ''' True while a deferred reflow is posted but not yet run; cleared by that callback or when
    ''' posting fails.
    ''' </summary>
    Private _finalVisualPassQueued As Boolean

    Public Sub New()
        ApplyOptimizedRenderingStyles()
        AutoScaleMode = AutoScaleMode.Dpi
        AutoValidate = Windows.Forms.AutoValidate.EnablePreventFocusChange
        KeyPreview = True
    End Sub

    Friend Sub ApplyOptimizedRenderingStyles()
        SetStyle(ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.UserPaint _
            Or ControlStyles.ResizeRedraw _
            Or ControlStyles.OptimizedDoubleBuffer, True)
        DoubleBuffered = True
        ResizeRedraw = True
        UpdateStyles()
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        EnsureCommercialContract()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        EnsureCommercialContract()
        MyBase.OnLoad(e)
        AdaptiveResolutionService.ReflowNow(Me, True)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        AdaptiveResolutionService.ReflowNow(Me, True)
        QueueFinalVisualPass()
    End Sub

    Protected Overrides Sub OnResizeEnd(e As EventArgs)
        MyBase.OnResizeEnd(e)
        AdaptiveResolutionService.ReflowNow(Me, True)
        QueueFinalVisualPass()
    End Sub

    Protected Overrides Sub OnActivated(e As EventArgs)
        MyBase.OnActivated(e)
        If WindowState <> FormWindowState.Minimized AndAlso IsHandleCreated Then QueueFinalVisualPass()
    End Sub

    Protected Overrides Sub OnFontChanged(e As EventArgs)
        MyBase.OnFontChanged(e)
        If IsHandleCreated AndAlso Visible Then QueueFinalVisualPass()
    End Sub

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible AndAlso IsHandleCreated Then QueueFinalVisualPass()
    End Sub

    Private Sub QueueFinalVisualPass()
        If _finalVisualPassQueued OrElse IsDisposed OrElse Disposing OrElse Not IsHandleCreated Then Return

        _finalVisualPassQueued = True

        Try
            ' The reflow runs later on the UI thread, after queued messages; the flag is cleared
            ' first so later events can post again.
            BeginInvoke(Sub()
                            _finalVisualPassQueued = False

                            If IsDisposed OrElse Disposing OrElse WindowState = FormWindowState.Minimized Then Return
                            AdaptiveResolutionService.ReflowNow(Me, True)
                        End Sub)
        Catch ex As InvalidOperationException
            _finalVisualPassQueued = False
        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Escape closes with Cancel only when no CancelButton would handle it and the form is
        ' hidden from the taskbar.
        If keyData = Keys.Escape AndAlso CancelButton Is Nothing AndAlso Not ShowInTaskbar Then
            DialogResult = DialogResult.Cancel
            Close()
            Return True
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub EnsureCommercialContract()
        If Not _commercialContractApplied Then
            _commercialContractApplied = True

            ' Only values still at their system defaults are replaced, so fonts and colors set
            ' earlier by a subclass or designer are kept.
            If Font Is Nothing OrElse Font.Equals(Control.DefaultFont) Then
                Font = New Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point)
            End If

            If BackColor = SystemColors.Control Then
                BackColor = Color.FromArgb(10, 14, 25)
            End If

            If ForeColor = SystemColors.ControlText Then
                ForeColor = Color.FromArgb(232, 239, 252)
            End If

            AccessibleRole = AccessibleRole.Window
        End If

        ' Runs on each call, falling back to the caption, or else the base class name.
        If String.IsNullOrWhiteSpace(AccessibleName) Then
            AccessibleName = If(String.IsNullOrWhiteSpace(Text), GetType(CommercialFormBase).Name, Text)
        End If

        AdaptiveResolutionService.Register(Me)
    End Sub
End Class
