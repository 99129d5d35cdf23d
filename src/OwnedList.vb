' Keeps an ordered list of SurfaceBinder items for a ConfigurableItem owner and exposes it through
' the non-generic IList so WinForms controls can bind to it. Typed public members do the work.
' Each IList member is a private forwarder that checks the Object argument's type and passes
' SurfaceBinder values on to the typed member, quietly ignoring anything else. Adding, inserting
' or setting by index calls SetParentItem on the item with the current owner. SetOwner applies a
' new owner to every item already held.
Partial Friend NotInheritable Class OwnedList
    Implements IList

    ''' <summary>
    ''' Backing store, whose order is the index order seen by every IList member.
    ''' </summary>
    Private items As New List(Of SurfaceBinder)
    ''' <summary>
    ''' Owner passed to each item's SetParentItem. It holds Nothing until SetOwner runs, so items
    ''' added before then receive that value.
    ''' </summary>
    Private _owner As ConfigurableItem

#Region "IList stuff for WinForms Controls"
    Public ReadOnly Property Count As Integer Implements ICollection.Count
        Get
            Return items.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Bounds are checked first so an ArgumentOutOfRangeException carries a resource message. The
    ''' valid range is 0 to Count-1, so with 3 items index 3 throws.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As SurfaceBinder
        Get
            If index < 0 OrElse index >= items.Count Then
                Throw New ArgumentOutOfRangeException(ResourceStrings.GetString(1790375828))
            End If
            Return items(index)
        End Get
        Set(ByVal value As SurfaceBinder)
            If index < 0 OrElse index >= items.Count Then
                Throw New ArgumentOutOfRangeException(ResourceStrings.GetString(1790375835))
            End If
            items(index) = value
            ' The new value gets the owner, while the displaced item receives no further call.
            value.SetParentItem(_owner)
        End Set
    End Property

    ''' <summary>
    ''' On set, a value that isn't a SurfaceBinder is ignored and the slot stays unchanged rather
    ''' than throwing.
    ''' </summary>
    Private Property ListItem(ByVal index As Integer) As Object Implements IList.Item
        Get
            Return Me(index)
        End Get
        Set(ByVal value As Object)
            If TypeOf value Is SurfaceBinder Then Me(index) = DirectCast(value, SurfaceBinder)
        End Set
    End Property

    ''' <summary>
    ''' Copies in list order starting at index, so the target needs Count free slots from there. For
    ''' example, 3 items copied at index 2 fill positions 2, 3 and 4.
    ''' </summary>
    Public Sub CopyToArray(ByVal array As Array, ByVal index As Integer) Implements ICollection.CopyTo
        For i As Integer = 0 To items.Count - 1
            array.SetValue(items(i), index + i)
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return items.GetEnumerator()
    End Function

    Public Function AddItem(ByVal item As SurfaceBinder) As SurfaceBinder
        items.Add(item)
        item.SetParentItem(_owner)
        Return item
    End Function

    Public Function ContainsItem(ByVal item As SurfaceBinder) As Boolean
        Return items.Contains(item)
    End Function

    ''' <summary>
    ''' Matches by reference with Is, whereas ContainsItem uses List.Contains and its default
    ''' equality. Returns -1 when the item is absent.
    ''' </summary>
    Public Function IndexOfItem(ByVal item As SurfaceBinder) As Integer
        For i As Integer = 0 To items.Count - 1
            If items(i) Is item Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Unlike the indexer, index may equal Count, which appends. With 3 items, index 3 adds at the
    ''' end and index 4 throws.
    ''' </summary>
    Public Sub InsertItem(ByVal index As Integer, ByVal item As SurfaceBinder)
        If index < 0 OrElse index > items.Count Then
            Throw New ArgumentOutOfRangeException(ResourceStrings.GetString(1790375822))
        End If
        items.Insert(index, item)
        item.SetParentItem(_owner)
    End Sub

    ''' <summary>
    ''' Removes only the first matching entry, and an absent item is ignored without error.
    ''' </summary>
    Public Sub RemoveItem(ByVal item As SurfaceBinder)
        items.Remove(item)
    End Sub

    ''' <summary>
    ''' Returns the new position, which is Count-1 because AddItem appends. A return of -1 means the
    ''' value was rejected and nothing was added.
    ''' </summary>
    Private Function AddObject(ByVal item As Object) As Integer
        If TypeOf item Is SurfaceBinder Then
            AddItem(DirectCast(item, SurfaceBinder))
            Return items.Count - 1
        Else
            Return -1
        End If
    End Function

    Private Function IListAdd(ByVal item As Object) As Integer Implements IList.Add
        Return AddObject(item)
    End Function

    Private Function ContainsObject(ByVal item As Object) As Boolean
        If TypeOf item Is SurfaceBinder Then
            Return ContainsItem(DirectCast(item, SurfaceBinder))
        Else
            Return False
        End If
    End Function

    Private Function IListContains(ByVal item As Object) As Boolean Implements IList.Contains
        Return ContainsObject(item)
    End Function

    Private Function IndexOfObject(ByVal item As Object) As Integer
        If TypeOf item Is SurfaceBinder Then
            Return IndexOfItem(DirectCast(item, SurfaceBinder))
        Else
            Return -1
        End If
    End Function

    Private Function IListIndexOf(ByVal item As Object) As Integer Implements IList.IndexOf
        Return IndexOfObject(item)
    End Function

    ''' <summary>
    ''' A non-SurfaceBinder value is dropped without any bounds check. Only SurfaceBinder values
    ''' reach InsertItem's range test.
    ''' </summary>
    Private Sub InsertObject(ByVal index As Integer, ByVal value As Object)
        If TypeOf value Is SurfaceBinder Then
            InsertItem(index, DirectCast(value, SurfaceBinder))
        End If
    End Sub

    Private Sub IListInsert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
        InsertObject(index, value)
    End Sub

    Private Sub RemoveObject(ByVal item As Object)
        If TypeOf item Is SurfaceBinder Then
            RemoveItem(DirectCast(item, SurfaceBinder))
        End If
    End Sub

    Private Sub IListRemove(ByVal item As Object) Implements IList.Remove
        RemoveObject(item)
    End Sub

    ''' <summary>
    ''' Uses the same 0 to Count-1 range as the indexer.
    ''' </summary>
    Public Sub RemoveAtIndex(ByVal index As Integer)
        If index < 0 OrElse index >= items.Count Then
            Throw New ArgumentOutOfRangeException(ResourceStrings.GetString(1790375861))
        End If
        items.RemoveAt(index)
    End Sub

    Private Sub IListRemoveAt(ByVal index As Integer) Implements IList.RemoveAt
        RemoveAtIndex(index)
    End Sub

    Public Sub ClearItems()
        items.Clear()
    End Sub

    Private Sub IListClear() Implements IList.Clear
        ClearItems()
    End Sub
#End Region

    ''' <summary>
    ''' Replaces the owner, then applies it to every held item, so items added earlier also get the
    ''' current owner.
    ''' </summary>
    Friend Sub SetOwner(ByVal owner As ConfigurableItem)
        _owner = owner
        ' SetParentItem must not add or remove items here, because changing a List while For Each walks
        ' it makes the next step throw.
        For Each item As SurfaceBinder In items
            item.SetParentItem(_owner)
        Next
    End Sub
End Class
