''' <summary>
''' Keeps a string-keyed map that ignores case and trims keys before every lookup, insert and
''' removal, so " Alpha " and "alpha" reach the same entry. For blank or whitespace-only keys,
''' TryGetValue and Remove return False and reset their output to Nothing. GetOrAdd throws for a
''' blank key or a null factory. GetOrAdd treats a stored Nothing as missing, calls the factory and
''' overwrites that entry. Enumeration copies the entries into a list and sorts it by key, ignoring
''' case, so items always come out in key order and changes made during a loop do not disturb it. No
''' locking is done.
''' </summary>
Friend NotInheritable Class CommercialSafeInvariantDictionary(Of TValue)
    Implements IEnumerable(Of KeyValuePair(Of String, TValue))

    Private ReadOnly _items As Dictionary(Of String, TValue)

    Public Sub New()
        _items = New Dictionary(Of String, TValue)(StringComparer.OrdinalIgnoreCase)
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return If(_items Is Nothing, 0, _items.Count)
        End Get
    End Property

    Public Function TryGetValue(key As String, ByRef value As TValue) As Boolean
        value = Nothing
        If _items Is Nothing OrElse String.IsNullOrWhiteSpace(key) Then
            Return False
        End If

        Return _items.TryGetValue(key.Trim(), value)
    End Function

    Public Function GetOrAdd(key As String, factory As Func(Of TValue)) As TValue
        If String.IsNullOrWhiteSpace(key) Then
            Throw New ArgumentException("A non-empty key is required.", NameOf(key))
        End If

        If factory Is Nothing Then
            Throw New ArgumentNullException(NameOf(factory))
        End If

        Dim normalizedKey As String = key.Trim()
        Dim existing As TValue = Nothing
        If _items.TryGetValue(normalizedKey, existing) AndAlso existing IsNot Nothing Then
            Return existing
        End If

        Dim created As TValue = factory()
        _items(normalizedKey) = created
        Return created
    End Function

    Public Function Remove(key As String, ByRef removed As TValue) As Boolean
        removed = Nothing
        If _items Is Nothing OrElse String.IsNullOrWhiteSpace(key) Then
            Return False
        End If

        Return _items.Remove(key.Trim(), removed)
    End Function

    Public Sub Clear()
        _items.Clear()
    End Sub

    Public Iterator Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, TValue)) Implements IEnumerable(Of KeyValuePair(Of String, TValue)).GetEnumerator
        If _items Is Nothing Then
            Return
        End If

        Dim snapshot As New List(Of KeyValuePair(Of String, TValue))(_items)
        snapshot.Sort(Function(left, right) String.Compare(left.Key, right.Key, StringComparison.OrdinalIgnoreCase))
        For Each item As KeyValuePair(Of String, TValue) In snapshot
            Yield item
        Next
    End Function

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
