' Keeps an ordered list of animation keys, of any IKey implementation, addressed by position
' through typed wrappers over CollectionBase's inner ArrayList. Swap exchanges two keys by
' removing and reinserting them. Unlike Track, the class carries no timing or enabled state, and
' its members are not Overridable.
Imports CALNOTIX.Libs.DX9Tools.Animation

Namespace Collections
Public Class IKeyCollection
    Inherits CollectionBase
    Implements IDisposable

    'IList compliance
    Public Sub Swap(ByVal Item1 As IKey, ByVal Item2 As IKey)
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer
        NewInd1 = IndexOf(Item1)
        NewInd2 = IndexOf(Item2)

        ' An IKey missing from the list gives -1 from IndexOf, which is caught here.
        If NewInd1 < 0 Or NewInd1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
        If NewInd2 < 0 Or NewInd2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
        If NewInd1 = NewInd2 Then Exit Sub 'do nothing
        Swap(NewInd1, NewInd2)
    End Sub

    Public Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
        Dim obj1 As IKey
        Dim obj2 As IKey
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer

        'validations
        If Index1 < 0 Or Index1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index1")
        If Index2 < 0 Or Index2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index2")
        If Index1 = Index2 Then Exit Sub 'do nothing

        ' Ordered low/high pair, converted back from IIf's Object result.
        NewInd1 = CInt(IIf(Index1 < Index2, Index1, Index2))
        NewInd2 = CInt(IIf(Index1 > Index2, Index1, Index2))
        obj1 = Item(NewInd1) 'object to be moved twice
        obj2 = Item(NewInd2) 'object to be moved once

        'cleanup
        Remove(NewInd2)
        ' Removing the high index first leaves the low index valid. For positions 0 and 1 of
        ' [A,B], the list goes to [A], then [], then [B], then [B,A].
        Remove(NewInd1)

        'add the first one
        Insert(NewInd1, obj2)
        Insert(NewInd2, obj1)
    End Sub

    'destroy collection and clean its orphaned objects
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Clears references only; the keys are not disposed.
        Me.Clear()
    End Sub

    Public Function Add(ByVal Item As IKey) As Integer
        ' Direct InnerList access, so no CollectionBase hooks run and Nothing may be stored.
        Return MyBase.InnerList.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As IKey) As Integer
        Return MyBase.InnerList.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As IKey)
        MyBase.InnerList.Insert(Index, Item)
    End Sub

    Default Public Property Item(ByVal Index As Integer) As IKey
        Get
            ' CType throws InvalidCastException if the slot holds an object that is not an IKey.
            Return CType(MyBase.InnerList.Item(Index), IKey)
        End Get
        Set(ByVal Value As IKey)
            MyBase.InnerList.Item(Index) = Value
        End Set
    End Property

    Public Sub Remove(ByVal Item As IKey)
        'remove object from collection
        MyBase.InnerList.Remove(Item)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        MyBase.InnerList.RemoveAt(Index)
    End Sub

    Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
        MyBase.InnerList.RemoveRange(Index, Count)
    End Sub
End Class
End Namespace
