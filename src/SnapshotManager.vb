' Keeps an oldest-first, size-capped list of named snapshots of a ProjectDocument so earlier
' states can be listed and restored. Add and Restore both go through DeepClone, and each entry
' disposes its own stored document on eviction, Clear or Dispose.
Imports System.Globalization

Public NotInheritable Class SnapshotManager
    Implements IDisposable

    Public Property Capacity As Integer = 10

    Private ReadOnly _items As New List(Of SnapshotEntry)()

    Public ReadOnly Property Count As Integer
        Get
            Return _items.Count
        End Get
    End Property

    Public Function GetDisplayNames() As String()
        ' Times are stored in UTC and shown in local time using the current culture's short date
        ' and time pattern.
        Return _items.Select(Function(item) $"{item.Name}  •  {item.CreatedUtc.ToLocalTime().ToString("g", CultureInfo.CurrentCulture)}").ToArray()
    End Function

    Public Sub Add(document As ProjectDocument, snapshotName As String)

        If document Is Nothing Then
            Throw New ArgumentNullException(NameOf(document))
        End If

        ' Null, empty or whitespace names become "Snapshot"; other names are trimmed.
        Dim safeName = If(String.IsNullOrWhiteSpace(snapshotName), "Snapshot", snapshotName.Trim())

        _items.Add(New SnapshotEntry(safeName, document.DeepClone()))
        ' A Capacity below 1 counts as 1. With Capacity 10, an eleventh Add disposes and removes
        ' the entry at index 0.
        While _items.Count > Math.Max(1, Capacity)
            _items(0).Dispose()
            _items.RemoveAt(0)
        End While

    End Sub

    Public Function Restore(index As Integer) As ProjectDocument

        ' Index 0 is the oldest entry, the same order GetDisplayNames returns.
        If index < 0 OrElse index >= _items.Count Then
            Throw New ArgumentOutOfRangeException(NameOf(index))
        End If

        Return _items(index).Document.DeepClone()

    End Function

    Public Sub Clear()

        For Each item In _items
            item.Dispose()
        Next
        _items.Clear()

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
    End Sub

    Private NotInheritable Class SnapshotEntry
        Implements IDisposable

        Public ReadOnly Name As String
        Public ReadOnly Document As ProjectDocument
        Public ReadOnly CreatedUtc As DateTime

        Public Sub New(snapshotName As String, document As ProjectDocument)
            Name = snapshotName
            Me.Document = document
            CreatedUtc = DateTime.UtcNow
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' An entry's document is disposed with it.
            Document.Dispose()
        End Sub

    End Class

End Class
