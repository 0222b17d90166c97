''' <summary>
''' Keeps the most recent items in a fixed-size circular array and drops the oldest once full. _head
''' marks the oldest item and _tail the next write slot. One slot is always left empty, so head
''' equal to tail means empty, never full. Index 0 of the indexer, GetRange and CopyTo is the oldest
''' item, and the enumerator reads through the indexer. Items can only be appended or cleared,
''' because Remove and Contains throw.
''' </summary>
Public Class HistoryCollection(Of T)
    Implements IEnumerable(Of T)
    Implements ICollection(Of T)

    ''' <summary>
    ''' Has capacity + 1 slots because ReDim takes an upper bound. With one slot kept empty, that
    ''' leaves room for exactly capacity items: New(3) holds 3 items in 4 slots.
    ''' </summary>
    Private _items() As T
    Private _head As Integer
    Private _tail As Integer
    Private _size As Integer


    Public Sub New(ByVal capacity As Integer)
        ReDim _items(capacity)
        _head = 0
        _tail = 0
        _size = 0
    End Sub

    Public Sub New(ByVal HistoryBase As HistoryCollection(Of T))
        _items = HistoryBase._items.Clone()
        _head = HistoryBase._head
        _tail = HistoryBase._tail
        ' The size is rebuilt from the pointers: 4 slots with head 3 and tail 1 give (1 - 3 + 4)
        ' Mod 4 = 2. The array clone is shallow, so both histories share the item objects.
        _size = (_tail - _head + _items.Length) Mod _items.Length
    End Sub

    Public Sub Add(ByVal item As T) Implements ICollection(Of T).Add
        _items(_tail) = item
        _tail = (_tail + 1) Mod _items.Length
        ' Clearing the new tail slot keeps the empty-slot rule. When the buffer was full, that
        ' slot held the oldest item, and the head = tail test below detects this.
        _items(_tail) = Nothing
        ' Full case: 4 slots, head 0, tail 3, size 3. Add writes slot 3, tail becomes 0, slot 0 is
        ' cleared, head moves to 1 and size stays 3.
        If _head = _tail Then
            _head = (_head + 1) Mod _items.Length
        Else
            _size += 1
        End If
    End Sub

    Public Function Remove(ByVal item As T) As Boolean Implements ICollection(Of T).Remove
        Throw New System.InvalidOperationException(ExceptionHelper.GetExceptionMessage(ExceptionHelper.ExceptionResource.InvalidOperation_CannotRemoveFromStackOrQueue))
    End Function

    Public Sub Clear() Implements ICollection(Of T).Clear
        ' Resets every slot to its default, so dropped items are no longer referenced.
        Array.Clear(_items, 0, _items.Length)
        _head = 0
        _tail = 0
        _size = 0
    End Sub

    Public Function Contains(ByVal item As T) As Boolean Implements ICollection(Of T).Contains
        Throw New System.NotSupportedException()
    End Function

    Public ReadOnly Property Count() As Integer Implements ICollection(Of T).Count
        Get
            Return _size
        End Get
    End Property

    ''' <summary>
    ''' Writes Count items, oldest first, starting at arrayIndex. The destination must have that
    ''' much room or Array.Copy throws.
    ''' </summary>
    Public Sub CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements ICollection(Of T).CopyTo
        If _tail >= _head Then
            System.Array.Copy(_items, _head, array, arrayIndex, _tail - _head)
        Else
            System.Array.Copy(_items, _head, array, arrayIndex, _items.Length - _head)
            System.Array.Copy(_items, 0, array, arrayIndex + _items.Length - _head, _tail)
        End If
    End Sub

    Public Function GetRange(ByVal index As Integer, ByVal count As Integer) As T()
        If index < 0 OrElse count < 0 Then
            Throw New ArgumentOutOfRangeException(IIf(index < 0, "index", "count").ToString, ExceptionHelper.GetExceptionMessage(ExceptionHelper.ExceptionResource.ArgumentOutOfRange_NeedNonNegNum))
        End If

        ' Also catches an index past Count, since count is already known to be non-negative. A
        ' count of 0 returns an empty array.
        If _size - index < count Then
            Throw New ArgumentException(ExceptionHelper.GetExceptionMessage(ExceptionHelper.ExceptionResource.Argument_InvalidOffLen))
        End If

        Dim RetVal(count - 1) As T
        Dim Start As Integer = (_head + index) Mod _items.Length
        Dim Stop_ As Integer = (Start + count) Mod _items.Length
        ' Stop_ before Start means the range wraps, e.g. 4 slots, head 3, index 0 and count
        ' 3 give Start 3 and Stop_ 2: slot 3, then slots 0 and 1. Count 0 gives Stop_ = Start.
        If Stop_ >= Start Then
            Array.Copy(_items, Start, RetVal, 0, Stop_ - Start)
        Else
            Array.Copy(_items, Start, RetVal, 0, _items.Length - Start)
            Array.Copy(_items, 0, RetVal, _items.Length - Start, Stop_)
        End If
        Return RetVal
    End Function

    Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of T).IsReadOnly
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The index is only reduced modulo the slot count, so i must stay within 0 to Count - 1. An i
    ''' equal to Count reads the empty slot and returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal i As Integer) As T
        Get
            Return _items((_head + i) Mod _items.Length)
        End Get
    End Property

    Private Function GetEnumeratorGeneric() As System.Collections.Generic.IEnumerator(Of T) Implements System.Collections.Generic.IEnumerable(Of T).GetEnumerator
        Return New Enumerator(Me)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New Enumerator(Me)
    End Function

    Structure Enumerator
        Implements IEnumerator(Of T)

        Private _hist As HistoryCollection(Of T)
        Private _currentElement As T
        ''' <summary>
        ''' Holds -1 before the first MoveNext, and -2 after reaching Count or after Dispose.
        ''' Current throws in both states.
        ''' </summary>
        Private _index As Integer

        Friend Sub New(ByVal hist As HistoryCollection(Of T))
            _hist = hist
            _index = -1
            _currentElement = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            _index = -2
            _currentElement = Nothing
        End Sub

        Public ReadOnly Property Current() As T Implements System.Collections.Generic.IEnumerator(Of T).Current
            Get
                If _index < 0 Then
                    If _index = -1 Then
                        Throw New InvalidOperationException(ExceptionHelper.GetExceptionMessage(ExceptionHelper.ExceptionResource.InvalidOperation_EnumNotStarted))
                    Else
                        Throw New InvalidOperationException(ExceptionHelper.GetExceptionMessage(ExceptionHelper.ExceptionResource.InvalidOperation_EnumEnded))
                    End If
                End If

                Return _currentElement
            End Get
        End Property

        Private ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If _index = -2 Then
                Return False
            End If

            _index += 1
            ' Count and items are read live at each step, so an Add during enumeration changes
            ' what later steps return.
            If _index = _hist.Count Then
                _index = -2
                _currentElement = Nothing
                Return False
            End If

            _currentElement = _hist(_index)
            Return True
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            _index = -1
            _currentElement = Nothing
        End Sub
    End Structure
End Class
