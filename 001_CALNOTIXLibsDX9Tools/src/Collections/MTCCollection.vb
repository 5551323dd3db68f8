' Keeps an ordered, typed list of MaterialTextureCombo objects on top of CollectionBase. Add,
' IndexOf, Insert, Remove and the indexer all go straight to InnerList, so positions shift
' whenever an entry is inserted or removed. Swap by item finds both positions and hands them to
' Swap by index, which exchanges the two entries by removing and reinserting them. Because these
' members bypass CollectionBase's public methods, its OnInsert and OnRemove hooks are not raised.
Imports System.Collections

Namespace Collections

    Public Class MTCCollection
        Inherits CollectionBase
        Implements IDisposable

        'Constructors
        Sub New()

        End Sub
        ''' <summary>
        ''' IndexOf returns -1 for an item that is not in the list, and the checks below turn that
        ''' into an ArgumentOutOfRangeException. If an item is stored twice, its first position is
        ''' used.
        ''' </summary>
        Public Sub Swap(ByVal Item1 As MaterialTextureCombo, ByVal Item2 As MaterialTextureCombo)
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
            Dim mobjLowestItem As MaterialTextureCombo
            Dim mobjHighestItem As MaterialTextureCombo
            'Rem - Exception Handling
            If Index1 < 0 Or Index1 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Index1")
            If Index2 < 0 Or Index2 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Index2")
            'Rem - Exit If items have same index
            If Index1 = Index2 Then Return
            'Rem - Get Lowest & Highest IDX
            mintLowestIndex = IIf(Index1 < Index2, Index1, Index2)
            mintHighestIndex = IIf(Index1 > Index2, Index1, Index2)
            ' Both entries are read before anything is removed, because the removals shift the
            ' positions of later entries.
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
            ' Only empties the list through CollectionBase.Clear. The combos themselves are not
            ' disposed here.
            Me.Clear()
        End Sub
        Public Function Add(ByVal Item As MaterialTextureCombo) As Integer
            Return Me.InnerList.Add(Item)
        End Function
        Public Function IndexOf(ByVal Item As MaterialTextureCombo) As Integer
            Return Me.InnerList.IndexOf(Item)
        End Function
        Public Sub Insert(ByVal Index As Integer, ByVal Item As MaterialTextureCombo)
            Me.InnerList.Insert(Index, Item)
        End Sub
        Default Public Property Item(ByVal Index As Integer) As MaterialTextureCombo
            Get
                Return Me.InnerList.Item(Index)
            End Get
            Set(ByVal Value As MaterialTextureCombo)
                Me.InnerList.Item(Index) = Value
            End Set
        End Property
        Public Sub Remove(ByVal Item As MaterialTextureCombo)
            Me.InnerList.Remove(Item)
        End Sub
        Public Sub Remove(ByVal Index As Integer)
            Me.InnerList.RemoveAt(Index)
        End Sub
        Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            ' Later entries move down by Count places. Inside this method the parameter hides the
            ' collection's Count property.
            Me.InnerList.RemoveRange(Index, Count)
        End Sub

    End Class

End Namespace
