' Keeps an ordered list of AnimatedStripItem objects plus a current-item position. The typed Add,
' Insert, IndexOf, Item and Remove members work straight on CollectionBase's inner ArrayList. Both
' Swap overloads exchange two entries by removing and reinserting them through those members.
Imports CALNOTIX.Libs.DX9Tools.Animation

Namespace Collections
Public Class AnimatedStripCollection
    Inherits CollectionBase
    Implements IDisposable

    'vars
    Friend mintCurrentItem As Integer

    'IList compliance
    Public Sub Swap(ByVal Item1 As AnimatedStripItem, ByVal Item2 As AnimatedStripItem)
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer
        NewInd1 = IndexOf(Item1)
        NewInd2 = IndexOf(Item2)

        ' Rejects the -1 that IndexOf returns for an item not in the list.
        If NewInd1 < 0 Or NewInd1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
        If NewInd2 < 0 Or NewInd2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
        If NewInd1 = NewInd2 Then Exit Sub 'do nothing
        Swap(NewInd1, NewInd2)
    End Sub

    Public Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
        Dim obj1 As AnimatedStripItem
        Dim obj2 As AnimatedStripItem
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer

        'validations
        If Index1 < 0 Or Index1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index1")
        If Index2 < 0 Or Index2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index2")
        If Index1 = Index2 Then Exit Sub 'do nothing

        ' Picks the lower and the higher position, with CInt converting IIf's Object result.
        NewInd1 = CInt(IIf(Index1 < Index2, Index1, Index2))
        NewInd2 = CInt(IIf(Index1 > Index2, Index1, Index2))
        obj1 = Item(NewInd1) 'object to be moved twice
        obj2 = Item(NewInd2) 'object to be moved once

        'cleanup
        Remove(NewInd2)
        ' Removing the higher position first keeps the lower one pointing at its original item.
        ' The two inserts then put each item in the other's old slot: positions 0 and 2 of [A,B,C]
        ' give [B], then [C,B], then [C,B,A].
        Remove(NewInd1)

        'add the first one
        Insert(NewInd1, obj2)
        Insert(NewInd2, obj1)
    End Sub

    'destroy collection and clean its orphaned objects
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Clear from CollectionBase empties the list without disposing any item.
        Me.Clear()
    End Sub

    Public Function Add(ByVal Item As AnimatedStripItem) As Integer
        ' Bypasses CollectionBase's On* hooks by using InnerList, and returns the index the item
        ' was stored at.
        Return MyBase.InnerList.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As AnimatedStripItem) As Integer
        Return MyBase.InnerList.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As AnimatedStripItem)
        MyBase.InnerList.Insert(Index, Item)
    End Sub

    Default Public Property Item(ByVal Index As Integer) As AnimatedStripItem
        Get
            Return CType(MyBase.InnerList.Item(Index), AnimatedStripItem)
        End Get
        Set(ByVal Value As AnimatedStripItem)
            MyBase.InnerList.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' ArrayList.Remove deletes the first equal entry and does nothing when none matches.
    ''' </summary>
    Public Sub Remove(ByVal Item As AnimatedStripItem)
        'remove object from collection
        MyBase.InnerList.Remove(Item)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        MyBase.InnerList.RemoveAt(Index)
    End Sub

    Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
        ' RemoveRange validates the whole range before removing anything.
        MyBase.InnerList.RemoveRange(Index, Count)
    End Sub

    Public Property CurrentItem() As Integer
        Get
            Return mintCurrentItem
        End Get
        Set(ByVal Value As Integer)
            mintCurrentItem = Value
        End Set
    End Property
End Class
End Namespace
