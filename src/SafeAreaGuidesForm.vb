Imports System.Globalization

''' <summary>
''' Generates guide sets for safe areas: each preset insets all four sides of the canvas by its
''' percentage of the width (left/right) and height (top/bottom).
''' </summary>
Partial Public Class SafeAreaGuidesForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' The constructor adds the list items in this order, and RebuildGuides reads Presets(index)
    ''' for each checked item index. Both must therefore stay in the same order, or a checked item
    ''' will produce another preset's guides.
    ''' </summary>
    Private Shared ReadOnly Presets As (Name As String, Percent As Double)() = {("Action Safe", 5.0), ("Title Safe", 10.0), ("Social Safe", 14.0), ("Broadcast Safe", 3.5)}
    Private ReadOnly _canvasSize As Size

    ''' <summary>
    ''' Never Nothing; empty when no preset or option is chosen.
    ''' </summary>
    Public ReadOnly Property GeneratedGuides As New List(Of CanvasGuide)()

    Public ReadOnly Property ReplaceExistingGuides As Boolean
        Get
            Return chkReplace.Checked
        End Get
    End Property

    Public Sub New(canvasSize As Size)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        _canvasSize = canvasSize
        For Each preset In Presets
            ' The second argument of Add sets the initial check state, so only Action Safe and
            ' Title Safe start checked.
            lstPresets.Items.Add(preset.Name & " (" & preset.Percent.ToString(CultureInfo.InvariantCulture) & "%)", preset.Name = "Action Safe" OrElse preset.Name = "Title Safe")
        Next
        ' The event arguments are passed on so that RebuildGuides can use the pending check state.
        ' The list still reports the old state while ItemCheck is being raised.
        AddHandler lstPresets.ItemCheck, Sub(sender, e) RebuildGuides(e)
        AddHandler chkCenter.CheckedChanged, Sub(sender, e) RebuildGuides()
        AddHandler chkThirds.CheckedChanged, Sub(sender, e) RebuildGuides()
        ' This first build fills GeneratedGuides and the preview from the default checks before
        ' any event has been raised.
        RebuildGuides()
    End Sub

    ''' <summary>
    ''' ItemCheck is raised before the check changes, so its new value is passed in.
    ''' </summary>
    Private Sub RebuildGuides(Optional changing As ItemCheckEventArgs = Nothing)
        GeneratedGuides.Clear()
        Dim w = _canvasSize.Width, h = _canvasSize.Height
        For index = 0 To lstPresets.Items.Count - 1
            ' The item being toggled uses its pending NewValue, and every other item uses the
            ' list's current checked state.
            If Not If(changing IsNot Nothing AndAlso changing.Index = index, changing.NewValue = CheckState.Checked, lstPresets.GetItemChecked(index)) Then Continue For
            Dim preset = Presets(index)
            ' Example: on a 1920×1080 canvas, Title Safe at 10% gives insetX 192 and insetY 108.
            ' That places vertical guides at 192 and 1728, and horizontal guides at 108 and 972.
            Dim insetX = CInt(Math.Round(w * preset.Percent / 100.0)), insetY = CInt(Math.Round(h * preset.Percent / 100.0))
            AddGuide(CanvasGuideOrientation.Vertical, insetX, preset.Name & " Left")
            AddGuide(CanvasGuideOrientation.Vertical, w - insetX, preset.Name & " Right")
            AddGuide(CanvasGuideOrientation.Horizontal, insetY, preset.Name & " Top")
            AddGuide(CanvasGuideOrientation.Horizontal, h - insetY, preset.Name & " Bottom")
        Next
        If chkCenter.Checked Then
            AddGuide(CanvasGuideOrientation.Vertical, w \ 2, "Center Vertical")
            AddGuide(CanvasGuideOrientation.Horizontal, h \ 2, "Center Horizontal")
        End If
        If chkThirds.Checked Then
            For third = 1 To 2
                ' Multiplication binds tighter than integer division, so the line computes (w ×
                ' third) \ 3. A width of 1920 gives 640 and 1280, and a width of 1000 gives 333
                ' and 666.
                AddGuide(CanvasGuideOrientation.Vertical, w * third \ 3, "Third Vertical " & third.ToString(CultureInfo.InvariantCulture))
                AddGuide(CanvasGuideOrientation.Horizontal, h * third \ 3, "Third Horizontal " & third.ToString(CultureInfo.InvariantCulture))
            Next
        End If
        lstPreview.Items.Clear()
        lstPreview.Items.AddRange(GeneratedGuides.Select(Function(g) CObj(g.ToString())).ToArray())
    End Sub

    Private Sub AddGuide(orientation As CanvasGuideOrientation, position As Integer, name As String)
        Dim limit = If(orientation = CanvasGuideOrientation.Vertical, _canvasSize.Width, _canvasSize.Height)
        ' The clamp is inclusive, so a guide may sit exactly on the far edge. A negative position,
        ' which a negative canvas size would produce, becomes 0.
        GeneratedGuides.Add(New CanvasGuide With {.Orientation = orientation, .Position = Math.Clamp(position, 0, limit), .Name = name})
    End Sub
End Class
