' Keeps a fixed-capacity circular queue of T values, tracked by a head index and an item count
' over one array. Items enter at the tail through Append, which refuses when nearly full, or
' through AppendOver, which drops the oldest item once full. PopFirst removes items from the head.
' IterateFirst must run before IterateNext, and the caller's count and position variables carry
' the walk from oldest to newest without removing anything.
Option Compare Text

'''''''''''''''''''''''''''''''''''''''''''''''''
' generic RingBuffer class
' with parameter checking. Buffersize 0 not supported and meaningless
Public Class CFrRingbuf(Of T)
    Public Enum eLimits
        DFT_BUFFER_SIZE = 127
        MIN_BUFFER_SIZE = 3
        MAX_BUFFER_SIZE = Integer.MaxValue
    End Enum

    Public Sub New(Optional ByVal buffersize As Integer = eLimits.DFT_BUFFER_SIZE)
        ' Sizes below 3 are raised to 3, so a size of zero or a negative size is never built.
        If buffersize < eLimits.MIN_BUFFER_SIZE Then buffersize = eLimits.MIN_BUFFER_SIZE
        _count = 0
        _start = 0
        _size = CUInt(buffersize)
        ' ReDim takes an upper bound and so allocates buffersize+1 slots, but indexing only uses
        ' slots 0 to _size-1.
        ReDim _buffer(buffersize)
    End Sub

    ' Return value: Could we fit all in?
    Public Function Append(ByVal t As T) As Boolean
        ' Refuses once count reaches _size-1, so this path holds at most _size-1 items; a size of
        ' 5 accepts four.
        If _count + 1 >= _size Then Return False
        ' Store t in index
        Dim index As UInteger = (_start + _count) Mod _size
        _buffer(index) = t
        _count = _count + 1
        Return True
    End Function

    ' When the ringbuffer is full, the earliest entry is clipped
    Public Sub AppendOver(ByVal t As T)
        ' The tail slot wraps: with size 5, start 3 and count 4, the new item goes to (3+4) Mod 5
        ' = 2.
        Dim index As UInteger = (_start + _count) Mod _size
        _buffer(index) = t
        If _count < _size Then
            ' one more item
            _count = _count + 1
        Else
            ' earliest entry is clipped
            _start = _start + 1
            ' When full, the write overwrote the head slot, so start steps past it and wraps to 0.
            If _start >= _size Then _start = _start - _size
        End If
    End Sub

    Public Sub Clear()
        _count = 0
        _start = 0
    End Sub

    ReadOnly Property count() As UInteger
        Get
            Return _count
        End Get
    End Property

    ''' <summary>
    ''' Returns the oldest item and sets count to the items still to visit and position to the next
    ''' slot.
    ''' </summary>
    Public Function IterateFirst(ByRef count As UInteger, ByRef position As UInteger, ByRef t As T) As Boolean
        ' 0 if has no items and return false
        If _count = 0 Then count = 0 : Return False
        ' Otherwise, start iterating
        position = _start
        t = _buffer(position)
        position = position + 1
        If position >= _size Then position = 0

        count = _count - 1
        Return True
    End Function

    ''' <summary>
    ''' Stops when count runs out or position wraps back to the head.
    ''' </summary>
    Public Function IterateNext(ByRef count As UInteger, ByRef position As UInteger, ByRef t As T) As Boolean
        ' 0 if has no items, count is 0 or iterated beyond first element and return false
        If _count = 0 OrElse count = 0 OrElse position = _start Then count = 0 : Return False
        ' Otherwise, iterate
        t = _buffer(position)
        position = position + 1
        If position >= _size Then position = 0
        count = count - 1
        Return True
    End Function
    Public Function PeekFirst() As T
        ' When empty, this returns whatever sits in slot 0 rather than failing.
        If _count = 0 Then Return _buffer(0)
        Return _buffer(_start)
    End Function

    Public Function PeekLast() As T
        If _count <= 0 Then Return _buffer(0)
        Dim idx As Integer
        ' The newest item is one slot behind the tail: with start 3, count 4 and size 5, the tail
        ' is 2, giving slot 1.
        idx = CInt((_start + _count) Mod _size)
        idx = idx - 1
        If idx < 0 Then idx = idx + CInt(_size)
        Return _buffer(idx)
    End Function

    Public Function PeekPrev() As T
        If _count <= 0 Then Return _buffer(0)
        Dim idx As Integer
        idx = CInt((_start + _count) Mod _size)
        ' Second newest: with the same numbers, 2-2 gives slot 0.
        idx = idx - 2
        If idx < 0 Then idx = idx + CInt(_size)
        Return _buffer(idx)
    End Function

    Public Function PopFirst(ByRef t As T) As Boolean
        If _count = 0 Then Return False
        t = _buffer(_start)
        _start = _start + 1
        ' The head wraps back to slot 0 past the last used slot.
        If _start >= _size Then _start = 0
        _count = _count - 1
        Return True
    End Function

    ReadOnly Property size() As UInteger
        Get
            Return _size
        End Get
    End Property

    ''' <summary>
    ''' _start is the head slot, _count the stored items and _size the number of slots in use.
    ''' </summary>
    Private _count, _start, _size As UInteger
    Private _buffer() As T
End Class
