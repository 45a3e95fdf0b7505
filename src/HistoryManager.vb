''' <summary>
''' Lightweight undo/redo stack that keeps full document snapshots in memory.
''' </summary>
Public NotInheritable Class HistoryManager
    Implements IDisposable

    ''' <summary>
    ''' Each entry owns its snapshot document, and disposing the entry disposes that snapshot, so a
    ''' snapshot must never also be handed to a caller.
    ''' </summary>
    Private NotInheritable Class HistoryEntry
        Implements IDisposable

        Public ReadOnly Label As String
        Public ReadOnly Document As ProjectDocument

        Public Sub New(label As String, document As ProjectDocument)
            Me.Label = label
            Me.Document = document
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Document.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The last element of each list is the top of its stack; Undo and Redo move entries between
    ''' the two lists, one per call.
    ''' </summary>
    Private ReadOnly _undo As New List(Of HistoryEntry)()
    Private ReadOnly _redo As New List(Of HistoryEntry)()

    ''' <summary>
    ''' Push always keeps at least one undo entry, even when Capacity is zero or negative.
    ''' </summary>
    Public Property Capacity As Integer = 20

    Public ReadOnly Property CanUndo As Boolean
        Get
            Return Me._undo.Count > 0
        End Get
    End Property

    Public ReadOnly Property CanRedo As Boolean
        Get
            Return Me._redo.Count > 0
        End Get
    End Property

    Public ReadOnly Property UndoLabel As String
        Get
            Return If(Me.CanUndo, Me._undo(Me._undo.Count - 1).Label, String.Empty)
        End Get
    End Property

    Public ReadOnly Property RedoLabel As String
        Get
            Return If(Me.CanRedo, Me._redo(Me._redo.Count - 1).Label, String.Empty)
        End Get
    End Property

    Public Function GetUndoLabels() As String()
        ' Labels come back newest first, so index 0 matches UndoLabel.
        Return Me._undo.AsEnumerable().Reverse().Select(Function(entry) entry.Label).ToArray()
    End Function

    Public Sub Push(document As ProjectDocument, label As String)
        ' The snapshot is a clone, so later edits to the caller's document do not change it. Any
        ' new push discards the whole redo branch.
        Me._undo.Add(New HistoryEntry(label, document.DeepClone()))
        Me.ClearList(Me._redo)

        ' Oldest entries are dropped from the front; with Capacity 20, a 21st push disposes and
        ' removes the first entry.
        While Me._undo.Count > Math.Max(1, Me.Capacity)
            Me._undo(0).Dispose()
            Me._undo.RemoveAt(0)
        End While
    End Sub

    Public Function Undo(current As ProjectDocument) As ProjectDocument
        If Not Me.CanUndo Then
            Return current
        End If

        Dim entry = Me._undo(Me._undo.Count - 1)
        Me._undo.RemoveAt(Me._undo.Count - 1)
        ' The present state is stored under the same label, so Redo can return to it.
        Me._redo.Add(New HistoryEntry(entry.Label, current.DeepClone()))
        ' The clone is taken before the entry is disposed, because disposal releases the stored
        ' snapshot; the caller receives a fresh copy it owns.
        Dim restored = entry.Document.DeepClone()
        entry.Dispose()
        Return restored
    End Function

    Public Function Redo(current As ProjectDocument) As ProjectDocument
        If Not Me.CanRedo Then
            Return current
        End If

        Dim entry = Me._redo(Me._redo.Count - 1)
        Me._redo.RemoveAt(Me._redo.Count - 1)
        Me._undo.Add(New HistoryEntry(entry.Label, current.DeepClone()))
        Dim restored = entry.Document.DeepClone()
        entry.Dispose()
        Return restored
    End Function

    Public Sub Clear()
        Me.ClearList(Me._undo)
        Me.ClearList(Me._redo)
    End Sub

    Private Shared Sub ClearList(entries As List(Of HistoryEntry))
        For Each entry In entries
            entry.Dispose()
        Next

        entries.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Clear()
    End Sub
End Class
