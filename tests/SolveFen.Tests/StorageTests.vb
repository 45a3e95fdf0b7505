Imports System.Drawing.Imaging

''' <summary>
''' Each test writes through a storage service and reads back with Load, then compares the values
''' field by field.
''' </summary>
Public Class StorageTests
    <Fact>
    Public Sub ProjectWithMetadataGuidesAndTwoLayersSurvivesSaveAndLoad()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".zdps")
        Using document = ProjectDocument.CreateBlank("Poster", 40, 30, Color.Navy)
            document.AddBlankLayer("Ink")
            ' AddBlankLayer leaves Ink active, as the check on Layers(1) shows. The
            ' half-transparent red pixel tests whether alpha survives saving.
            document.ActiveLayer.Bitmap.SetPixel(3, 4, Color.FromArgb(128, 255, 0, 0))
            document.ActiveLayer.Opacity = 0.55F
            document.Metadata.Title = "Launch"
            document.Metadata.Author = "Studio"
            document.Guides.Add(New CanvasGuide With {.Orientation = CanvasGuideOrientation.Horizontal, .Position = 12, .Name = "Base"})
            Dim files As New ProjectFileService()
            files.Save(document, path)

            Using loaded = files.Load(path)
                Assert.Equal(New Size(40, 30), loaded.CanvasSize)
                Assert.Equal(2, loaded.Layers.Count)
                Assert.Equal("Ink", loaded.Layers(1).Name)
                Assert.Equal(0.55F, loaded.Layers(1).Opacity)
                ' The colours are compared as ARGB integers, so alpha 128 and the red channel must
                ' come back exactly.
                Assert.Equal(Color.FromArgb(128, 255, 0, 0).ToArgb(), loaded.Layers(1).Bitmap.GetPixel(3, 4).ToArgb())
                ' The background layer must keep the Navy fill set by CreateBlank.
                Assert.Equal(Color.Navy.ToArgb(), loaded.Layers(0).Bitmap.GetPixel(0, 0).ToArgb())
                Assert.Equal("Launch", loaded.Metadata.Title)
                Assert.Equal("Studio", loaded.Metadata.Author)
                Assert.Equal(CanvasGuideOrientation.Horizontal, loaded.Guides.Single().Orientation)
                Assert.Equal(12, loaded.Guides.Single().Position)
            End Using
        End Using
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub SettingsSurviveSaveAndLoadInTheSettingsFile()
        ' The service saves to and loads from AppPaths.SettingsFile, which other tests in this run
        ' also rewrite.
        Dim service As New SettingsService()
        Dim settings = service.Load()
        settings.ShowGrid = True
        settings.GridSize = 48
        settings.RecentProjects = New List(Of String) From {"/tmp/one.zdps"}
        service.Save(settings)
        Assert.True(File.Exists(AppPaths.SettingsFile))

        ' Reloading through the same service must return the saved values, including the
        ' recent-projects list.
        Dim loaded = service.Load()
        Assert.True(loaded.ShowGrid)
        Assert.Equal(48, loaded.GridSize)
        Assert.Equal("/tmp/one.zdps", loaded.RecentProjects.Single())
    End Sub
End Class
