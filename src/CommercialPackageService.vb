Option Strict On
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Builds a commercial release package: a new folder with the native .zdps source, PNG and JPEG
''' renders, the preflight report, the optional visible-layer PNGs and web pack, and a SHA-256
''' list of every file in it.
''' </summary>
Public NotInheritable Class CommercialPackageService
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The folder is "name_version_package" under parentFolder, numbered _2, _3, ... when taken.
    ''' Returns its full path.
    ''' </summary>
    Public Shared Function BuildPackage(document As ProjectDocument, parentFolder As String, report As CommercialPreflightReport, versionLabel As String, includeVisibleLayers As Boolean, includeWebPack As Boolean) As String
        If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
        ' A missing report is allowed and produces an empty preflight-report.txt. Only a report
        ' with errors stops the build, and it stops before anything is written to disk.
        If report IsNot Nothing AndAlso report.ErrorCount > 0 Then Throw New InvalidOperationException("The preflight report has release-blocking errors.")

        Dim baseName = ExportService.SafeFileName(document.Name)
        ' The parent is made absolute so that the file paths enumerated later begin with
        ' packageFolder, which the relative-path Substring below depends on.
        Dim folderBase = Path.Combine(Path.GetFullPath(parentFolder), baseName & "_" & ExportService.SafeFileName(versionLabel) & "_package")
        Dim packageFolder = folderBase
        Dim counter = 2
        ' A plain file with the same name also blocks the folder name. Example:
        ' "Poster_v1_package" exists, so the loop tries "Poster_v1_package_2", then "_3", and so
        ' on.
        While Directory.Exists(packageFolder) OrElse File.Exists(packageFolder)
            packageFolder = folderBase & "_" & counter.ToString(CultureInfo.InvariantCulture)
            counter += 1
        End While
        Directory.CreateDirectory(Path.Combine(packageFolder, "renders"))

        Call New ProjectFileService().Save(document, Path.Combine(packageFolder, "source", baseName & ".zdps"), False)
        Using composite = document.RenderComposite(True)
            composite.Save(Path.Combine(packageFolder, "renders", baseName & ".png"), ImageFormat.Png)
            ' JPEG cannot hold alpha, so the composite is drawn over white on a 24bpp bitmap and
            ' transparent areas come out white.
            Using flattened As New Bitmap(composite.Width, composite.Height, PixelFormat.Format24bppRgb)
                Using graphics = Drawing.Graphics.FromImage(flattened)
                    graphics.Clear(Color.White)
                    graphics.DrawImageUnscaled(composite, 0, 0)
                End Using
                flattened.Save(Path.Combine(packageFolder, "renders", baseName & ".jpg"), ImageFormat.Jpeg)
            End Using
        End Using
        File.WriteAllText(Path.Combine(packageFolder, "preflight-report.txt"), If(report Is Nothing, String.Empty, report.ToText()))
        If includeVisibleLayers Then ExportService.ExportVisibleLayers(document, Path.Combine(packageFolder, "layers"))
        If includeWebPack Then ExportService.ExportWebPack(document, Path.Combine(packageFolder, "web"))

        Dim checksums As New StringBuilder()
        checksums.AppendLine("# SHA-256 " & versionLabel)
        Using sha = SHA256.Create()
            ' The listing is taken before SHA256SUMS.txt is written, so that file never lists
            ' itself. Ordinal order keeps the entries stable between builds.
            For Each filePath In Directory.GetFiles(packageFolder, "*", SearchOption.AllDirectories).OrderBy(Function(p) p, StringComparer.Ordinal)
                ' Example: "C:\out\P_v1_package\renders\P.png" becomes "renders/P.png". The +1
                ' skips the separator after the folder.
                Dim relative = filePath.Substring(packageFolder.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                Dim hash = sha.ComputeHash(File.ReadAllBytes(filePath))
                ' Each line is lowercase hex, two spaces, then the relative path, the layout that
                ' sha256sum checks.
                checksums.AppendLine(String.Concat(hash.Select(Function(b) b.ToString("x2", CultureInfo.InvariantCulture))) & "  " & relative)
            Next
        End Using
        File.WriteAllText(Path.Combine(packageFolder, "SHA256SUMS.txt"), checksums.ToString())
        Return packageFolder
    End Function
End Class
