Option Strict On
Option Explicit On

''' <summary>
''' The per-user folders of the studio, under LocalApplicationData\SolveFen. The paths are fixed
''' for the session; EnsureCreated makes the folders and may throw, which its callers catch.
''' </summary>
Public NotInheritable Class AppPaths
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property AppDataDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SolveFen")
    Public Shared ReadOnly Property AutosaveDirectory As String = Path.Combine(AppDataDirectory, "Autosave")
    Public Shared ReadOnly Property LogDirectory As String = Path.Combine(AppDataDirectory, "Logs")
    Public Shared ReadOnly Property ReportsDirectory As String = Path.Combine(AppDataDirectory, "Reports")
    Public Shared ReadOnly Property AssetLibraryDirectory As String = Path.Combine(AppDataDirectory, "AssetLibrary")
    Public Shared ReadOnly Property SettingsFile As String = Path.Combine(AppDataDirectory, "settings.json")

    Public Shared Sub EnsureCreated()
        For Each folder In {AppDataDirectory, AutosaveDirectory, LogDirectory, ReportsDirectory, AssetLibraryDirectory}
            Directory.CreateDirectory(folder)
        Next
    End Sub
End Class
