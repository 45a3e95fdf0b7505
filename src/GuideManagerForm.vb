''' <summary>
''' Lets the user build a list of horizontal and vertical canvas guides for a canvas of a fixed
''' size, starting from guides passed in through DeepClone. Each button handler changes the private
''' _guides list and then calls RefreshGuideList, which rebuilds the list box in the same order, so
''' list-box indexes line up with _guides indexes. The orientation combo picks the dimension that
''' bounds a position: Height for Horizontal and Width for Vertical. ResultGuides hands the finished
''' list back as a fresh list of DeepClone results.
''' </summary>
Public Class GuideManagerForm
    Inherits CommercialFormBase

    Private ReadOnly _canvasSize As Size
    Private ReadOnly _guides As New List(Of CanvasGuide)

    Public Sub New(canvasSize As Size, sourceGuides As IEnumerable(Of CanvasGuide))
        ' Each dimension is raised to at least 1, so the position ranges and the thirds and golden
        ' calculations always work on a positive size.
        _canvasSize = New Size(Math.Max(1, canvasSize.Width), Math.Max(1, canvasSize.Height))
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)
        If sourceGuides IsNot Nothing Then
            For Each guide In sourceGuides
                If guide IsNot Nothing Then _guides.Add(guide.DeepClone())
            Next
        End If
        ' The item order matters, because other methods treat SelectedIndex 1 as Horizontal and
        ' any other value as Vertical.
        cboOrientation.Items.AddRange({"Vertical", "Horizontal"})
        cboOrientation.SelectedIndex = 0
        UpdateMaximum()
        RefreshGuideList()
    End Sub

    Public ReadOnly Property ResultGuides As List(Of CanvasGuide)
        Get
            ' Each read builds a new list, so changes the caller makes to that list do not alter
            ' _guides.
            Return _guides.Select(Function(guide) guide.DeepClone()).ToList()
        End Get
    End Property

    Private Sub OrientationChanged(sender As Object, e As EventArgs) Handles cboOrientation.SelectedIndexChanged
        ' Returns early while the controls do not exist yet, because UpdateMaximum uses all three
        ' of them.
        If cboOrientation Is Nothing OrElse nudPosition Is Nothing OrElse lblRange Is Nothing Then Return
        UpdateMaximum()
    End Sub

    Private Sub UpdateMaximum()
        Dim maxPosition = If(cboOrientation.SelectedIndex = 1, _canvasSize.Height, _canvasSize.Width)
        nudPosition.Maximum = Math.Max(0, maxPosition)
        ' Lowers the value when the new limit is smaller. For example, 900 on a 1200 × 800 canvas
        ' drops to 800 after switching to Horizontal.
        If nudPosition.Value > nudPosition.Maximum Then nudPosition.Value = nudPosition.Maximum
        lblRange.Text = "Canvas: " & _canvasSize.Width.ToString(Globalization.CultureInfo.InvariantCulture) & " × " & _canvasSize.Height.ToString(Globalization.CultureInfo.InvariantCulture) & " px"
    End Sub

    Private Sub AddGuide_Click(sender As Object, e As EventArgs) Handles btnAddGuide.Click
        Dim orientation = If(cboOrientation.SelectedIndex = 1, CanvasGuideOrientation.Horizontal, CanvasGuideOrientation.Vertical)
        Dim position = CInt(nudPosition.Value)
        Dim maxPosition = If(orientation = CanvasGuideOrientation.Horizontal, _canvasSize.Height, _canvasSize.Width)
        ' Clamps again to the dimension for the chosen orientation, so the stored position never
        ' leaves the canvas range.
        position = Math.Clamp(position, 0, maxPosition)
        Dim guideName = txtGuideName.Text.Trim()
        _guides.Add(New CanvasGuide() With {.Orientation = orientation, .Position = position, .Name = guideName})
        txtGuideName.Clear()
        RefreshGuideList()
    End Sub

    Private Sub RemoveGuide_Click(sender As Object, e As EventArgs) Handles btnRemoveGuide.Click
        ' Does nothing when no row is selected. The index can be used on _guides directly because
        ' RefreshGuideList keeps both lists in the same order.
        If lstGuides.SelectedIndex < 0 OrElse lstGuides.SelectedIndex >= _guides.Count Then Return
        _guides.RemoveAt(lstGuides.SelectedIndex)
        RefreshGuideList()
    End Sub

    Private Sub ClearGuides_Click(sender As Object, e As EventArgs) Handles btnClearGuides.Click
        _guides.Clear()
        RefreshGuideList()
    End Sub

    Private Sub AddCenterGuides_Click(sender As Object, e As EventArgs) Handles btnCenterGuides.Click
        ' Unlike the thirds and golden buttons, these are added without a duplicate check, so
        ' repeated clicks add repeated centre guides.
        _guides.Add(New CanvasGuide() With {.Orientation = CanvasGuideOrientation.Vertical, .Position = _canvasSize.Width \ 2, .Name = "Center Vertical"})
        _guides.Add(New CanvasGuide() With {.Orientation = CanvasGuideOrientation.Horizontal, .Position = _canvasSize.Height \ 2, .Name = "Center Horizontal"})
        RefreshGuideList()
    End Sub

    Private Sub AddThirdsGuides_Click(sender As Object, e As EventArgs) Handles btnThirdsGuides.Click
        AddUniqueGuide(CanvasGuideOrientation.Vertical, _canvasSize.Width \ 3, "Third Vertical 1")
        ' Integer division truncates: for a width of 1000 this gives 333 here and 666 here.
        AddUniqueGuide(CanvasGuideOrientation.Vertical, _canvasSize.Width * 2 \ 3, "Third Vertical 2")
        AddUniqueGuide(CanvasGuideOrientation.Horizontal, _canvasSize.Height \ 3, "Third Horizontal 1")
        AddUniqueGuide(CanvasGuideOrientation.Horizontal, _canvasSize.Height * 2 \ 3, "Third Horizontal 2")
        RefreshGuideList()
    End Sub

    Private Sub AddGoldenGuides_Click(sender As Object, e As EventArgs) Handles btnGoldenGuides.Click
        ' CInt rounds to the nearest integer, so a width of 1000 gives 382 and 618 for p1 and p2.
        Dim p1 = CInt(_canvasSize.Width * 0.3819660112501051)
        Dim p2 = CInt(_canvasSize.Width * 0.6180339887498949)
        Dim p3 = CInt(_canvasSize.Height * 0.3819660112501051)
        Dim p4 = CInt(_canvasSize.Height * 0.6180339887498949)
        AddUniqueGuide(CanvasGuideOrientation.Vertical, p1, "Golden Vertical 1")
        AddUniqueGuide(CanvasGuideOrientation.Vertical, p2, "Golden Vertical 2")
        AddUniqueGuide(CanvasGuideOrientation.Horizontal, p3, "Golden Horizontal 1")
        AddUniqueGuide(CanvasGuideOrientation.Horizontal, p4, "Golden Horizontal 2")
        RefreshGuideList()
    End Sub

    Private Sub AddUniqueGuide(orientation As CanvasGuideOrientation, position As Integer, guideName As String)
        Dim maxPosition = If(orientation = CanvasGuideOrientation.Horizontal, _canvasSize.Height, _canvasSize.Width)
        position = Math.Clamp(position, 0, maxPosition)
        ' A guide counts as already present if one with the same orientation lies within 1 pixel.
        ' For example, an existing vertical guide at 333 blocks a new one at 334.
        Dim exists = _guides.Any(Function(existingGuide) existingGuide.Orientation = orientation AndAlso Math.Abs(existingGuide.Position - position) <= 1)
        If Not exists Then _guides.Add(New CanvasGuide() With {.Orientation = orientation, .Position = position, .Name = guideName})
    End Sub

    Private Sub RefreshGuideList()
        ' BeginUpdate and EndUpdate bracket the rebuild, and the Finally ensures EndUpdate runs
        ' even if a ToString call throws.
        lstGuides.BeginUpdate()
        Try
            lstGuides.Items.Clear()
            For Each guide In _guides
                lstGuides.Items.Add(guide.ToString())
            Next
        Finally
            lstGuides.EndUpdate()
        End Try
        lblCount.Text = _guides.Count.ToString(Globalization.CultureInfo.InvariantCulture) & " custom guides"
    End Sub

End Class
