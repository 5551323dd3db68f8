''' <summary>
''' Keeps D3DGraphicFont objects in an ordered list addressed by position, through typed wrappers
''' over CollectionBase's inner ArrayList. Swap exchanges two entries by removing both and inserting
''' each at the other's old index.
''' </summary>
Public Class D3DGraphicFontCollection
    Inherits CollectionBase
    Implements IDisposable

    'IList compliance
    Public Sub Swap(ByVal Item1 As D3DGraphicFont, ByVal Item2 As D3DGraphicFont)
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer
        NewInd1 = IndexOf(Item1)
        NewInd2 = IndexOf(Item2)

        ' Rejects the -1 that IndexOf returns when the font was never added.
        If NewInd1 < 0 Or NewInd1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
        If NewInd2 < 0 Or NewInd2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
        If NewInd1 = NewInd2 Then Exit Sub 'do nothing
        Swap(NewInd1, NewInd2)
    End Sub

    Public Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
        Dim obj1 As D3DGraphicFont
        Dim obj2 As D3DGraphicFont
        Dim NewInd1 As Integer
        Dim NewInd2 As Integer

        'validations
        If Index1 < 0 Or Index1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index1")
        If Index2 < 0 Or Index2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index2")
        If Index1 = Index2 Then Exit Sub 'do nothing

        ' Low and high positions, with CInt needed because IIf returns Object.
        NewInd1 = CInt(IIf(Index1 < Index2, Index1, Index2))
        NewInd2 = CInt(IIf(Index1 > Index2, Index1, Index2))
        obj1 = Item(NewInd1) 'object to be moved twice
        obj2 = Item(NewInd2) 'object to be moved once

        'cleanup
        Remove(NewInd2)
        ' The higher entry is already gone, so this lower index still refers to obj1. For
        ' positions 2 and 1 of [A,B,C], the removals give [A], and the inserts give [A,C] and then
        ' [A,C,B].
        Remove(NewInd1)

        'add the first one
        Insert(NewInd1, obj2)
        Insert(NewInd2, obj1)
    End Sub

    'destroy collection and clean its orphaned objects
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Empties the list via CollectionBase.Clear without disposing any D3DGraphicFont.
        Me.Clear()
    End Sub

    Public Function Add(ByVal Item As D3DGraphicFont) As Integer
        ' Goes through InnerList, so no CollectionBase hook validates the item, and Nothing is
        ' accepted.
        Return MyBase.InnerList.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As D3DGraphicFont) As Integer
        Return MyBase.InnerList.IndexOf(Item)
    End Function

    Public Sub Insert(ByVal Index As Integer, ByVal Item As D3DGraphicFont)
        MyBase.InnerList.Insert(Index, Item)
    End Sub

    Default Public Property Item(ByVal Index As Integer) As D3DGraphicFont
        Get
            Return CType(MyBase.InnerList.Item(Index), D3DGraphicFont)
        End Get
        Set(ByVal Value As D3DGraphicFont)
            MyBase.InnerList.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses ArrayList.Remove: the first match is removed, and an absent item is ignored.
    ''' </summary>
    Public Sub Remove(ByVal Item As D3DGraphicFont)
        'remove object from collection
        MyBase.InnerList.Remove(Item)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        MyBase.InnerList.RemoveAt(Index)
    End Sub

    Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
        ' RemoveRange validates Index and Count against the list before removing anything.
        MyBase.InnerList.RemoveRange(Index, Count)
    End Sub

End Class
