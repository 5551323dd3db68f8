' Keeps an ordered, index-addressed list of animation keys (any IKey) together with three
' settings: an enabled flag, a base time and a current key index. Typed Add, Insert, IndexOf, Item
' and Remove members wrap CollectionBase's inner ArrayList, and Swap builds on them by removing
' and reinserting entries. Every member is Overridable, so a derived track that changes Remove or
' Insert also changes how Swap and the array form of Remove behave.
Imports CALNOTIX.Libs.DX9Tools.Animation

Namespace Animation
Public Class Track
    Inherits CollectionBase
    Implements IDisposable

    'vars
    Protected mintCurrentKey As Integer
    Protected mlngBaseTime As Long
    ''' <summary>
    ''' New tracks start enabled; this flag, BaseTime and CurrentKeyIndex are only stored here, and
    ''' nothing in this class checks CurrentKeyIndex against Count.
    ''' </summary>
    Protected mblnEnabled As Boolean = True

    Public Overridable Property Enabled() As Boolean
        Get
            Return Me.mblnEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.mblnEnabled = Value
        End Set
    End Property

    Public Overridable Property BaseTime() As Long
        Get
            Return Me.mlngBaseTime
        End Get
        Set(ByVal Value As Long)
            Me.mlngBaseTime = Value
        End Set
    End Property

    Public Overridable Property CurrentKeyIndex() As Integer
        Get
            Return Me.mintCurrentKey
        End Get
        Set(ByVal Value As Integer)
            Me.mintCurrentKey = Value
        End Set
    End Property

    'IList compliance
    Public Overridable Sub Swap(ByVal Item1 As IKey, ByVal Item2 As IKey)
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer
        NewInd1 = IndexOf(Item1)
        NewInd2 = IndexOf(Item2)

        ' IndexOf yields -1 for a key that is not in the list, and this range check turns that
        ' into ArgumentOutOfRangeException; two equal keys give the same index, so the swap is
        ' skipped.
        If NewInd1 < 0 Or NewInd1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
        If NewInd2 < 0 Or NewInd2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
        If NewInd1 = NewInd2 Then Exit Sub 'do nothing
        Swap(NewInd1, NewInd2)
    End Sub

    Public Overridable Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
        Dim obj1 As IKey
        Dim obj2 As IKey
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer

        'validations
        If Index1 < 0 Or Index1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index1")
        If Index2 < 0 Or Index2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index2")
        If Index1 = Index2 Then Exit Sub 'do nothing

        ' Orders the two positions as low and high; CInt is needed because IIf returns Object.
        NewInd1 = CInt(IIf(Index1 < Index2, Index1, Index2))
        NewInd2 = CInt(IIf(Index1 > Index2, Index1, Index2))
        obj1 = Item(NewInd1) 'object to be moved twice
        obj2 = Item(NewInd2) 'object to be moved once

        'cleanup
        Remove(NewInd2)
        ' The higher slot was removed just before this, so the lower index still points at its
        ' original item. Example: [A,B,C,D,E] with indexes 3 and 1 gives low 1 and high 3;
        ' removing 3 then 1 leaves [A,C,E], inserting D at 1 gives [A,D,C,E], and inserting B at 3
        ' gives [A,D,C,B,E].
        Remove(NewInd1)

        'add the first one
        Insert(NewInd1, obj2)
        ' Valid only after the lower insert has brought the list back to Count - 1 items, so the
        ' higher index lands exactly where obj2 used to be.
        Insert(NewInd2, obj1)
    End Sub

    'destroy collection and clean its orphaned objects
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' CollectionBase.Clear drops the references only; no key is disposed.
        Me.Clear()
    End Sub

    Public Overridable Function Add(ByVal Item As IKey) As Integer
        ' Writes to InnerList directly, so CollectionBase's OnInsert and OnValidate hooks never
        ' run; Nothing is accepted, and the return value is the new key's index.
        Return MyBase.InnerList.Add(Item)
    End Function

    Public Overridable Function IndexOf(ByVal Item As IKey) As Integer
        Return MyBase.InnerList.IndexOf(Item)
    End Function

    Public Overridable Sub Insert(ByVal Index As Integer, ByVal Item As IKey)
        MyBase.InnerList.Insert(Index, Item)
    End Sub

    Default Public Overridable Property Item(ByVal Index As Integer) As IKey
        Get
            Return CType(MyBase.InnerList.Item(Index), IKey)
        End Get
        Set(ByVal Value As IKey)
            MyBase.InnerList.Item(Index) = Value
        End Set
    End Property

    Public Overridable Sub Remove(ByVal Item As IKey)
        'remove object from collection
        MyBase.InnerList.Remove(Item)
    End Sub

    Public Overridable Sub Remove(ByVal Index As Integer)
        MyBase.InnerList.RemoveAt(Index)
    End Sub

    Public Overridable Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
        ' RemoveRange throws if Index and Count do not describe a range inside the list, before
        ' anything is removed.
        MyBase.InnerList.RemoveRange(Index, Count)
    End Sub

    Public Overridable Sub Remove(ByVal Indexes() As Integer)
        Dim i As Integer
        ' Walks from the last entry back so that removals do not shift positions still waiting to
        ' be removed, which holds when the indexes are in ascending order: {1,3} on [A,B,C,D,E]
        ' removes D and then B, leaving [A,C,E]. A repeated index removes two neighbouring keys.
        For i = Indexes.GetUpperBound(0) To Indexes.GetLowerBound(0) Step -1
            Me.Remove(Indexes(i))
        Next i
    End Sub
End Class

End Namespace
