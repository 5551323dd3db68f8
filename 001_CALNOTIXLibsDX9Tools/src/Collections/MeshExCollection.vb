' Keeps an ordered, typed list of MeshEx objects on top of CollectionBase. Its typed members call
' InnerList directly, so positions shift whenever an entry is inserted or removed, and
' CollectionBase's OnInsert and OnRemove hooks are not raised. Swap by item looks up both
' positions with IndexOf and delegates to Swap by index, which exchanges two entries through a
' fixed order of removals and insertions.
Imports System.Collections

Namespace Collections

    Public Class MeshExCollection
        Inherits CollectionBase
        Implements IDisposable

        'Constructors
        Sub New()

        End Sub
        ''' <summary>
        ''' An item not in the list yields index -1, which the checks below reject. A duplicated
        ''' item is located by its first occurrence.
        ''' </summary>
        Public Sub Swap(ByVal Item1 As MeshEx, ByVal Item2 As MeshEx)
            Dim mintIndex1 As Integer
            Dim mintIndex2 As Integer
            mintIndex1 = IndexOf(Item1)
            mintIndex2 = IndexOf(Item2)
            If mintIndex1 < 0 Or mintIndex1 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
            If mintIndex2 < 0 Or mintIndex2 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
            If mintIndex1 = mintIndex2 Then Return
            Swap(mintIndex1, mintIndex2)
        End Sub
        Public Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
            Dim mintLowestIndex As Integer
            Dim mintHighestIndex As Integer
            Dim mobjLowestItem As MeshEx
            Dim mobjHighestItem As MeshEx
            'Rem - Exception Handling
            If Index1 < 0 Or Index1 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Index1")
            If Index2 < 0 Or Index2 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Index2")
            'Rem - Exit If items have same index
            If Index1 = Index2 Then Return
            'Rem - Get Lowest & Highest IDX
            mintLowestIndex = IIf(Index1 < Index2, Index1, Index2)
            mintHighestIndex = IIf(Index1 > Index2, Index1, Index2)
            ' Both meshes are captured before the removals, which shift everything after them.
            mobjLowestItem = Item(mintLowestIndex)
            mobjHighestItem = Item(mintHighestIndex)
            'Rem - Remove
            Me.Remove(mintHighestIndex)
            Me.Remove(mintLowestIndex)
            'Rem - Insert
            Insert(mintLowestIndex, mobjHighestItem)
            Insert(mintHighestIndex, mobjLowestItem)
        End Sub

        'Functions
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Empties the list through CollectionBase.Clear. The meshes are not disposed by this
            ' call.
            Me.Clear()
        End Sub
        Public Function Add(ByVal Item As MeshEx) As Integer
            ' The returned position is the old Count, for example 2 when two meshes were already
            ' stored.
            Return Me.InnerList.Add(Item)
        End Function
        Public Function IndexOf(ByVal Item As MeshEx) As Integer
            Return Me.InnerList.IndexOf(Item)
        End Function
        Public Sub Insert(ByVal Index As Integer, ByVal Item As MeshEx)
            Me.InnerList.Insert(Index, Item)
        End Sub
        Default Public Property Item(ByVal Index As Integer) As MeshEx
            Get
                Return Me.InnerList.Item(Index)
            End Get
            Set(ByVal Value As MeshEx)
                Me.InnerList.Item(Index) = Value
            End Set
        End Property
        Public Sub Remove(ByVal Item As MeshEx)
            ' Removes only the first matching entry. An absent item is ignored.
            Me.InnerList.Remove(Item)
        End Sub
        Public Sub Remove(ByVal Index As Integer)
            Me.InnerList.RemoveAt(Index)
        End Sub
        Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            Me.InnerList.RemoveRange(Index, Count)
        End Sub

    End Class

End Namespace
