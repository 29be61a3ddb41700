''' <summary>
''' Wraps a private List(Of T) so that every member takes a lock on that list for exactly one
''' operation. Each call is atomic by itself, but a Count read followed by an index or RemoveAt call
''' is not held under one lock, so another thread can change the list in between.
''' </summary>
Public NotInheritable Class ThreadSafeList(Of T)

    ''' <summary>
    ''' The list is also the lock object, and only this class can lock on it.
    ''' </summary>
    Private _list As New List(Of T)

    Public ReadOnly Property Count() As Integer
        Get
            SyncLock _list
                Return _list.Count
            End SyncLock
        End Get 'readOnly
    End Property

    Default Public Property Item(ByVal index As Integer) As T
        Get
            SyncLock _list
                ' An index outside 0 to Count-1 throws here, inside the lock.
                Return _list(index)
            End SyncLock
        End Get
        Set(ByVal value As T)
            SyncLock _list
                _list(index) = value
            End SyncLock
        End Set
    End Property

    Public Sub Add(ByVal item As T)
        SyncLock _list
            _list.Add(item)
        End SyncLock
    End Sub

    Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
        SyncLock _list
            _list.RemoveRange(index, count)
        End SyncLock
    End Sub

    Public Function Remove(ByVal item As T) As Boolean
        SyncLock _list
            ' Only the first matching element is removed; False means no match.
            Return _list.Remove(item)
        End SyncLock
    End Function

    Public Sub RemoveAt(ByVal index As Integer)
        SyncLock _list
            _list.RemoveAt(index)
        End SyncLock
    End Sub

    Public Function ToArray() As T()
        SyncLock _list
            ' Returns a copy taken under the lock, so callers can loop over it without holding the
            ' lock.
            Return _list.ToArray
        End SyncLock
    End Function

    Public Sub Clear()
        SyncLock _list
            _list.Clear()
        End SyncLock
    End Sub

End Class
