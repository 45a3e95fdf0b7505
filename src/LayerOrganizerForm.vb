' Shows a dialog where the user picks one layer operation and optional scope filters. The caller
' reads the choices afterwards through read-only properties. The constructor fills the action list
' and sets defaults, then calls UpdateOptionState. Each change of selection calls it again, so the
' enabled controls and the help text stay in step with the chosen action.
Imports System.Globalization

Public Partial Class LayerOrganizerForm
    Inherits CommercialFormBase

    Public Sub New(layerCount As Integer, activeLayerName As String)
        InitializeComponent()
        FuturisticThemeService.ApplyStudioForm(Me)

        ' The order of these items must match the index mapping in SelectedAction, so reordering
        ' or inserting an item changes which action each index returns.
        cboAction.Items.AddRange(New Object() {
            "Show matching layers",
            "Isolate active layer",
            "Invert visibility",
            "Lock matching layers",
            "Unlock matching layers",
            "Set opacity"
        })
        cboAction.SelectedIndex = 0
        nudOpacity.Value = 100D

        lblDocumentSummary.Text = $"{layerCount.ToString(CultureInfo.InvariantCulture)} layers • Active: {If(String.IsNullOrWhiteSpace(activeLayerName), "None", activeLayerName)}"
        UpdateOptionState()
    End Sub

    Public ReadOnly Property SelectedAction As LayerOrganizerAction
        Get
            ' Index 0 falls to ShowTargets, and so does any other index, including -1 when nothing
            ' is selected.
            Select Case cboAction.SelectedIndex
                Case 1 : Return LayerOrganizerAction.IsolateActive
                Case 2 : Return LayerOrganizerAction.InvertVisibility
                Case 3 : Return LayerOrganizerAction.LockTargets
                Case 4 : Return LayerOrganizerAction.UnlockTargets
                Case 5 : Return LayerOrganizerAction.SetOpacity
                Case Else : Return LayerOrganizerAction.ShowTargets
            End Select
        End Get
    End Property

    Public ReadOnly Property VisibleLayersOnly As Boolean
        Get
            Return chkVisibleOnly.Checked
        End Get
    End Property

    Public ReadOnly Property UnlockedLayersOnly As Boolean
        Get
            Return chkUnlockedOnly.Checked
        End Get
    End Property

    Public ReadOnly Property TargetOpacity As Single
        Get
            ' Converts the percent value into a fraction, so 75 becomes 0.75.
            Return CSng(nudOpacity.Value / 100D)
        End Get
    End Property

    Private Sub ActionChanged(sender As Object, e As EventArgs) Handles cboAction.SelectedIndexChanged
        UpdateOptionState()
    End Sub

    Private Sub UpdateOptionState()
        nudOpacity.Enabled = SelectedAction = LayerOrganizerAction.SetOpacity
        Dim isolateMode = SelectedAction = LayerOrganizerAction.IsolateActive
        ' Isolate mode disables both scope filters but leaves their Checked values unchanged, so
        ' the filter properties still return them.
        chkVisibleOnly.Enabled = Not isolateMode
        chkUnlockedOnly.Enabled = Not isolateMode
        lblActionHelp.Text = If(isolateMode,
            "Isolate Active makes the active layer visible and hides every other layer.",
            "Scope filters limit which layers are changed. All changes are recorded in Undo/History.")
    End Sub
End Class
