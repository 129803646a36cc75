' Wraps an array so callers can read it through IList(Of T), while every member of the interface
' that would change the list throws NotSupportedException. Indexing, counting, searching, copying
' and enumerating all read the wrapped array directly. The extension module builds the view from
' an array. The view keeps the caller's array reference, so changes made through that array by
' whoever still holds it show through the view.
Imports System.Runtime.CompilerServices

''' <summary>
''' A read-only view over an array: its items can be read but not replaced.
''' </summary>
Public Class ReadOnlyArray(Of T)
    Implements IList(Of T)

    ''' <summary>
    ''' Set once in the constructor; the view itself never writes to it.
    ''' </summary>
    Private ReadOnly _array As T()

    Public Sub New(ByVal array As T())
        _array = array
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return _array(index)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer Implements ICollection(Of T).Count
        Get
            Return _array.Length
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            Return _array.Length
        End Get
    End Property

    ''' <summary>
    ''' The interface indexer is private, so code holding the class type sees only the read-only
    ''' Default property; through IList(Of T) the getter reads normally and the setter throws.
    ''' </summary>
    Private Property IListItem(ByVal index As Integer) As T Implements IList(Of T).Item
        Get
            Return _array(index)
        End Get
        Set(ByVal value As T)
            Throw New NotSupportedException("The array is read-only.")
        End Set
    End Property

    ''' <summary>
    ''' Reports True so interface users can tell the list cannot change before they try.
    ''' </summary>
    Private ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of T).IsReadOnly
        Get
            Return True
        End Get
    End Property

    Public Function IndexOf(ByVal item As T) As Integer Implements IList(Of T).IndexOf
        ' Uses the default equality of T, returning the first matching index or -1.
        Return Array.IndexOf(_array, item)
    End Function

    Public Function Contains(ByVal item As T) As Boolean Implements ICollection(Of T).Contains
        ' Example: for {3, 5}, Contains(5) finds index 1 and returns True; Contains(7) gets -1 and
        ' returns False.
        Return IndexOf(item) >= 0
    End Function

    Public Sub CopyTo(ByVal array() As T, ByVal arrayIndex As Integer) Implements ICollection(Of T).CopyTo
        _array.CopyTo(array, arrayIndex)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        ' The cast gives the array's typed enumerator, which yields the items in index order.
        Return DirectCast(_array, IEnumerable(Of T)).GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _array.GetEnumerator
    End Function

    ''' <summary>
    ''' Insert, RemoveAt, Add, Clear and Remove are private interface members that all throw, so the
    ''' length never changes through the view.
    ''' </summary>
    Private Sub Insert(ByVal index As Integer, ByVal item As T) Implements IList(Of T).Insert
        Throw New NotSupportedException("The array is read-only.")
    End Sub

    Private Sub RemoveAt(ByVal index As Integer) Implements IList(Of T).RemoveAt
        Throw New NotSupportedException("The array is read-only.")
    End Sub

    Private Sub Add(ByVal item As T) Implements ICollection(Of T).Add
        Throw New NotSupportedException("The array is read-only.")
    End Sub

    Private Sub Clear() Implements ICollection(Of T).Clear
        Throw New NotSupportedException("The array is read-only.")
    End Sub

    Private Function Remove(ByVal item As T) As Boolean Implements ICollection(Of T).Remove
        Throw New NotSupportedException("The array is read-only.")
    End Function
End Class

Public Module ReadOnlyArrayExtensions
    ''' <summary>
    ''' Wraps the array in a read-only view.
    ''' </summary>
    <Extension()> _
    Public Function ToReadOnly(Of T)(ByVal array As T()) As ReadOnlyArray(Of T)
        Return New ReadOnlyArray(Of T)(array)
    End Function

    ''' <summary>
    ''' Makes an array that holds only the given item.
    ''' </summary>
    <Extension()> _
    Public Function ToSingleArray(Of T)(ByVal item As T) As T()
        ' The result has Length 1; a Nothing item gives an array holding Nothing.
        Return New T() {item}
    End Function
End Module
