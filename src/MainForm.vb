' Declares fixed width limits for the tools panel, inspector panel and workspace divider, plus
' per-form fields holding the open document and tracking unsaved changes, panel resizing and busy
' or queued layout work.
Partial Public Class MainForm
    Inherits CommercialFormBase

    ''' <summary>
    ''' Each panel has a minimum, maximum and default width; the defaults of 360 and 520 fall inside
    ''' the 160–560 and 300–1100 ranges.
    ''' </summary>
    Private Const MinToolsPanelLogical As Single = 160.0F
    Private Const MaxToolsPanelLogical As Single = 560.0F
    Private Const MinInspectorPanelLogical As Single = 300.0F
    Private Const MaxInspectorPanelLogical As Single = 1100.0F
    Private Const DefaultToolsPanelLogical As Single = 360.0F
    Private Const DefaultInspectorPanelLogical As Single = 520.0F
    Private Const WorkspaceDividerLogical As Single = 10.0F

    Private _document As ProjectDocument
    Private _startupInitialized As Boolean
    Private _dirty As Boolean
    Private _refreshingLayers As Boolean
    Private _updatingNavigator As Boolean
    Private _distractionFree As Boolean
    Private _panelResizeMode As Integer
    Private _panelResizeStartX As Integer
    Private _panelResizeStartTools As Single
    Private _panelResizeStartInspector As Single
    Private _restoreWorkspaceQueued As Boolean
    Private _workspaceRestoreGeneration As Integer
    Private _workspaceMetricsBusy As Boolean
    Private _inspectorReflowBusy As Boolean
    Private _inspectorReflowQueued As Boolean
    Private _toolReflowBusy As Boolean
    Private _recoveryPromptShown As Boolean

End Class
