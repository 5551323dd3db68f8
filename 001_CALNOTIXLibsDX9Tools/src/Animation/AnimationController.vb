' Keeps an ordered list of Track objects on top of CollectionBase, with typed members that pass
' straight through to InnerList. Reordering goes through the two Swap overloads. The Track form
' finds both positions with IndexOf and hands them to the index form, which does the move with two
' removals and two insertions. Dispose simply clears the list.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports CALNOTIX.Libs.DX9Tools.Animation

#End Region

Namespace Animation
Public Class AnimationController
    Inherits System.Collections.CollectionBase
    Implements IDisposable

#Region "Methods"

    ''' <summary>
    ''' IndexOf gives -1 for a track that is not in the list, and the checks turn that into an
    ''' ArgumentOutOfRangeException naming the argument. If the same track is passed twice, or a
    ''' track sits in the list twice, both lookups return the same first index and nothing changes.
    ''' </summary>
    Public Sub Swap(ByVal Item1 As Track, ByVal Item2 As Track)
        Dim mintIdx1, mintIdx2 As Integer
        mintIdx1 = Me.IndexOf(Item1)
        mintIdx2 = Me.IndexOf(Item2)
        If mintIdx1 < 0 Or mintIdx1 > Me.Count - 1 Then _
            Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
        If mintIdx2 < 0 Or mintIdx2 > Me.Count - 1 Then _
            Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
        If mintIdx1 = mintIdx2 Then Exit Sub
        Me.Swap(mintIdx1, mintIdx2)
    End Sub

    ''' <summary>
    ''' Both bounds are checked before anything is moved, so a bad index leaves the list untouched.
    ''' </summary>
    Public Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
        If Index1 < 0 Or Index1 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index1")
        If Index2 < 0 Or Index2 > Me.Count - 1 Then Throw New ArgumentOutOfRangeException("Index2")
        If Index1 = Index2 Then Exit Sub
        Dim mintIdx1 As Integer
        Dim mintIdx2 As Integer
        ' Orders the pair so the higher slot is removed first, which keeps the lower index
        ' pointing at the right item.
        mintIdx1 = CInt(IIf(Index1 < Index2, Index1, Index2))
        mintIdx2 = CInt(IIf(Index1 > Index2, Index1, Index2))
        Dim mobjItem1 As Track
        Dim mobjItem2 As Track
        mobjItem1 = Me.Item(mintIdx1)
        mobjItem2 = Me.Item(mintIdx2)
        ' With A,B,C,D and Swap(1,3): removing 3 and then 1 leaves A,C. Inserting D at 1 gives
        ' A,D,C, and inserting B at 3 gives A,D,C,B.
        Me.Remove(mintIdx2)
        Me.Remove(mintIdx1)
        Me.Insert(mintIdx1, mobjItem2)
        Me.Insert(mintIdx2, mobjItem1)
    End Sub

    ''' <summary>
    ''' Only empties the list; no method is called on the tracks it held.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Clear()
    End Sub

#End Region

#Region "Methods(Collection)"

    ''' <summary>
    ''' These members call InnerList directly, so CollectionBase's OnInsert, OnRemove and OnSet
    ''' hooks are not raised.
    ''' </summary>
    Public Overloads Function Add(ByVal Item As CALNOTIX.Libs.DX9Tools.Animation.Track) As Integer
        Return InnerList.Add(Item)
    End Function

    Public Function IndexOf(ByVal Item As CALNOTIX.Libs.DX9Tools.Animation.Track) As Integer
        Return InnerList.IndexOf(Item)
    End Function

    Public Overloads Sub Insert(ByVal Index As Integer, ByVal Item As Track)
        InnerList.Insert(Index, Item)
    End Sub

    Default Public Property Item(ByVal Index As Integer) As CALNOTIX.Libs.DX9Tools.Animation.Track
        Get
            Return CType(InnerList.Item(Index), Track)
        End Get
        Set(ByVal Value As CALNOTIX.Libs.DX9Tools.Animation.Track)
            InnerList.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Removes only the first matching reference and does nothing if the track is absent.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Item As CALNOTIX.Libs.DX9Tools.Animation.Track)
        InnerList.Remove(Item)
    End Sub

    Public Overloads Sub Remove(ByVal Index As Integer)
        InnerList.RemoveAt(Index)
    End Sub

    ''' <summary>
    ''' Removes Count tracks starting at Index. A range running past the end raises
    ''' ArgumentException from RemoveRange.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
        InnerList.RemoveRange(Index, Count)
    End Sub

#End Region

End Class

End Namespace
