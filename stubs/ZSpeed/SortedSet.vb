' Stand-in for ZSpeed's SortedSet: a serializable collection kept in the order of its comparer.
' Items that compare equal keep the order in which they were added.
Imports System.Runtime.Serialization

Namespace ZSpeed

    ''' <summary>
    ''' Keeps items in a List and serializes them as the comparer plus an array, which the protected
    ''' constructor reads back. Add binary-searches for the first item that compares greater, so it
    ''' needs a non-null comparer. Remove and Contains use the list's default equality, not the
    ''' comparer.
    ''' </summary>
    <Serializable()>
    Public Class SortedSet(Of T)
        Implements ICollection(Of T), ISerializable

        Private Const SerializationItems As String = "Items"
        Private Const SerializationComparer As String = "Comparer"

        Private ReadOnly _items As List(Of T)
        Private ReadOnly _comparer As IComparer(Of T)

        Public Sub New(ByVal comparer As IComparer(Of T))
            _comparer = comparer
            _items = New List(Of T)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            _comparer = DirectCast(info.GetValue(SerializationComparer, GetType(IComparer(Of T))), IComparer(Of T))
            _items = New List(Of T)(DirectCast(info.GetValue(SerializationItems, GetType(T())), T()))
        End Sub

        Protected Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue(SerializationComparer, _comparer, GetType(IComparer(Of T)))
            info.AddValue(SerializationItems, _items.ToArray(), GetType(T()))
        End Sub

        ''' <summary>
        ''' Gets the item at the specified place in sorted order.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements ICollection(Of T).Count
            Get
                Return _items.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of T).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Inserts the item at its sorted place, after any items that compare equal to it.
        ''' </summary>
        Public Sub Add(ByVal item As T) Implements ICollection(Of T).Add
            Dim lo = 0, hi = _items.Count
            While lo < hi
                Dim mid = (lo + hi) \ 2
                If _comparer.Compare(_items(mid), item) <= 0 Then lo = mid + 1 Else hi = mid
            End While
            _items.Insert(lo, item)
        End Sub

        Public Function Remove(ByVal item As T) As Boolean Implements ICollection(Of T).Remove
            Return _items.Remove(item)
        End Function

        Public Function Contains(ByVal item As T) As Boolean Implements ICollection(Of T).Contains
            Return _items.Contains(item)
        End Function

        Public Sub Clear() Implements ICollection(Of T).Clear
            _items.Clear()
        End Sub

        Public Sub CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements ICollection(Of T).CopyTo
            _items.CopyTo(array, arrayIndex)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

    End Class

End Namespace
