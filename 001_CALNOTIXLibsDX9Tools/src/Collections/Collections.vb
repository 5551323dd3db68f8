Imports CALNOTIX.Libs.DX9Tools.Animation
Imports Microsoft.DirectX.Direct3D

#Region "Actual Code"
Namespace Collections
    ''' <summary>
    ''' A sparse array of writers. Removing an item leaves a Nothing slot instead of shifting later
    ''' items, so an index returned by Add stays valid until that item is removed or Clear is
    ''' called. Count is the array length with free slots included; ActualCount is the number of
    ''' occupied slots.
    ''' </summary>
    Public Class XMLDebugLogFileWriterCollection

#Region "Start up"
        Public Sub New()
        End Sub
#End Region

#Region "Private Helper Functions"
        ''' <summary>
        ''' Finds the first free spot in the array. Encapsulating the search routine havles the duplicate code.
        ''' </summary>
        Private Function FirstFreeIndex() As Integer
            ' The scan starts at slot 0, so Add always refills the lowest free slot before growing
            ' the array.
            Dim i As Integer
            For i = 0 To mobjItems.Length - 1
                If mobjItems(i) Is Nothing Then Return i
            Next
            ' -1 means every slot is occupied.
            Return -1
        End Function

#End Region

#Region "Data Varibles"
        Private mobjItems As XMLDebugLogFileWriter()
        ''' <summary>
        ''' Specifys the acual number of items added to the array.
        ''' </summary>
        Private mintActualCount As Integer = 0
#End Region

#Region "Methods"
        ''' <summary>
        ''' Adds an item to the collection.
        ''' </summary>
        ''' <returns>The index of the added item.</returns>
        ''' <remarks>Identical items can be added more than once.</remarks>
        Public Function Add(ByVal Item As XMLDebugLogFileWriter) As Integer
            ' Nothing is refused because a Nothing slot is what marks a free spot.
            If Item Is Nothing Then Throw New ArgumentNullException("Item")
            Dim i As Integer
            If mobjItems Is Nothing Then
                ReDim mobjItems(0)
                i = 0
            Else
                i = FirstFreeIndex()
                'End of the array
                If i = -1 Then
                    ' ReDim takes an upper bound, so passing the old length grows the array by
                    ' exactly one slot. A full array of length 3 becomes length 4, and the item
                    ' goes to index 3. The whole array is copied on each growth.
                    ReDim Preserve mobjItems(mobjItems.Length)
                    i = mobjItems.Length - 1
                End If
            End If
            mintActualCount += 1
            ' Only the reference is stored; the writer stays shared with the caller.
            mobjItems(i) = Item 'Objects are refrences by default
            Return i
        End Function
        ''' <summary>
        ''' Clears the whole array.
        ''' </summary>
        Public Sub Clear()
            ' Dropping the array frees every slot at once. Indexes handed out earlier stop being
            ' valid, and the next Add starts again at index 0.
            Erase mobjItems
            mobjItems = Nothing
            mintActualCount = 0
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Gets or sets the item at the given index.
        ''' </summary>
        ''' <remarks>This property accounts for zero based systems.</remarks>
        ''' <exception cref="ArgumentOutOfRangeException">If the passed index is not in the collection.</exception>
        Default Public Property Item(ByVal Index As Integer) As XMLDebugLogFileWriter
            Get
                ' An empty collection has no valid index, so any index throws.
                If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
                If Index < 0 Then Throw New ArgumentOutOfRangeException
                If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                Return mobjItems(Index)
            End Get
            Set(ByVal Value As XMLDebugLogFileWriter)
                If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
                If Index < 0 Then Throw New ArgumentOutOfRangeException
                If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                'Mantian our actual count.
                If mobjItems(Index) Is Nothing Then
                    'Are we adding ?
                    If Not Value Is Nothing Then mintActualCount += 1
                Else
                    'Are we remving ?
                    If Value Is Nothing Then mintActualCount -= 1
                End If
                ' Setting Nothing frees the slot for reuse by a later Add.
                mobjItems(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' The array count includes spaces free in the array.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                ' Callers looping from 0 to Count - 1 must expect Nothing in freed slots.
                If Not mobjItems Is Nothing Then
                    Return mobjItems.Length
                Else
                    Return 0
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the number of items acually added to the collection and not removed.
        ''' </summary>
        Public ReadOnly Property ActualCount() As Integer
            Get
                Return mintActualCount
            End Get
        End Property
#End Region

#Region "Removal Methods"
        ''' <summary>
        ''' Removes the item(s) from the collection.
        ''' </summary>
        ''' <param name="Index">The zero based index of the item that should be removed.</param>
        ''' <exception cref="ArgumentOutOfRangeException">If the passed index is not in the collection.</exception>
        Public Sub Remove(ByVal Index As Integer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            If Not mobjItems(Index) Is Nothing Then mintActualCount -= 1
            mobjItems(Index) = Nothing
        End Sub

        ''' <summary>
        ''' Removes the item(s) from the collection.
        ''' </summary>
        ''' <param name="Indexs">The zero based indexs of the item that should be removed.</param>
        ''' <exception cref="ArgumentOutOfRangeException">If the passed index is not in the collection.</exception>
        Public Sub Remove(ByVal Indexs() As Integer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            Dim i As Integer
            ' Each index is checked just before it is cleared, so a bad index throws after the
            ' earlier entries have already been cleared.
            For i = Indexs.GetLowerBound(0) To Indexs.GetUpperBound(0)
                If Indexs(i) < 0 Then Throw New ArgumentOutOfRangeException
                If Indexs(i) > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                If Not mobjItems(Indexs(i)) Is Nothing Then mintActualCount -= 1
                mobjItems(Indexs(i)) = Nothing
            Next
        End Sub
        ''' <summary>
        ''' Removes item(s) from the collection.
        ''' </summary>
        ''' <param name="Index">The zero based index to start from.</param>
        ''' <param name="Count">The number of slots to clear, from Index on.</param>
        ''' <exception cref="ArgumentOutOfRangeException">If the passed index is not in the collection.</exception>
        ''' <exception cref="ArgumentException">If An invalid parameter combination is passed to the method.</exception>
        Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            If Index + Count > mobjItems.Length Then Throw New ArgumentException
            Dim i As Integer
            For i = Index To Index + Count - 1
                If Not mobjItems(i) Is Nothing Then mintActualCount -= 1
                mobjItems(i) = Nothing
            Next
        End Sub
        ''' <summary>
        ''' Removes the item(s) from the collection.
        ''' </summary>
        ''' <exception cref="ArgumentOutOfRangeException">If the passed index is not in the collection.</exception>
        Public Sub Remove(ByVal Item As XMLDebugLogFileWriter)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            Dim i As Integer
            ' Array.IndexOf compares with Equals and returns the first match. The same writer may
            ' be added more than once, so each call frees only its lowest slot.
            i = Array.IndexOf(mobjItems, Item)
            ' An item that is not in the collection throws rather than being ignored.
            If i = -1 Then Throw New ArgumentOutOfRangeException
            If Not mobjItems(i) Is Nothing Then mintActualCount -= 1
            mobjItems(i) = Nothing
        End Sub
#End Region

    End Class
    ''' <summary>
    ''' A list of Track items. Unlike the sparse collections, it closes the gap on removal, so later
    ''' indexes shift down by one.
    ''' </summary>
    Public Class TrackCollection
        Inherits CollectionBase
        Implements IDisposable

#Region "Start up"
        Public Sub New()
        End Sub
#End Region

#Region "Swap"

        ''' <summary>
        ''' Items are found by IndexOf, so with duplicates the first occurrence of each is used.
        ''' Passing the same item twice does nothing.
        ''' </summary>
        Public Overloads Sub Swap(ByVal Item1 As Track, ByVal Item2 As Track)
            Dim i1, i2 As Integer
            i1 = IndexOf(Item1)
            i2 = IndexOf(Item2)
            If i1 < 0 Or i1 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
            If i2 < 0 Or i2 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
            If i1 = i2 Then Exit Sub
            Swap(i1, i2)
        End Sub

        Public Overloads Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
            If Index1 < 0 Or Index1 > (Count - 1) Then _
                Throw New ArgumentOutOfRangeException("Index1")
            If Index2 < 0 Or Index2 > (Count - 1) Then _
                Throw New ArgumentOutOfRangeException("Index2")
            If Index1 = Index2 Then Exit Sub
            Dim iLow, iHi As Integer
            ' IIf returns Object, hence the CType. Putting the two indexes in order lets the
            ' removals and inserts below keep positions right.
            iLow = CType(IIf(Index1 < Index2, Index1, Index2), Integer)
            iHi = CType(IIf(Index1 > Index2, Index1, Index2), Integer)
            Dim tmpIlow As Track = Item(iLow)
            Dim tmpIhi As Track = Item(iHi)
            ' The higher index is removed first so the lower index still points at its item. The
            ' lower insert comes first so the list is long enough for the higher one. Example with
            ' A B C D, swapping 1 and 3: remove 3 gives A B C, remove 1 gives A C, insert D at 1
            ' gives A D C, insert B at 3 gives A D C B.
            Me.Remove(iHi)
            Me.Remove(iLow)
            Me.Insert(iLow, tmpIhi)
            Me.Insert(iHi, tmpIlow)
        End Sub
#End Region

#Region "IDisposable"
        ''' <summary>
        ''' To release resources used whilst in run.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' This only empties the list; the Track objects are not disposed here.
            Clear()
        End Sub
#End Region

#Region "Methods"
        Public Function Add(ByVal Item As Track) As Integer
            ' InnerList bypasses the CollectionBase On... hooks. ArrayList.Add returns the new
            ' item's index and accepts Nothing.
            Return InnerList.Add(Item)
        End Function

        Public Shadows Function IndexOf(ByVal Item As Track) As Integer
            Return InnerList.IndexOf(Item)
        End Function

        Public Sub Insert(ByVal Index As Integer, ByVal Item As Track)
            InnerList.Insert(Index, Item)
        End Sub

        Default Public Overloads Property Item(ByVal Index As Integer) As Track
            Get
                Return CType(InnerList.Item(Index), Track)
            End Get
            Set(ByVal Value As Track)
                InnerList.Item(Index) = Value
            End Set
        End Property

        Public Overloads Sub Remove(ByVal Item As Track)
            ' ArrayList.Remove removes only the first match and does nothing if the item is
            ' absent.
            InnerList.Remove(Item)
        End Sub

        Public Overloads Sub Remove(ByVal Index As Integer)
            InnerList.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' Removes a range of items from this collection.
        ''' </summary>
        ''' <param name="Index">The index to start from.</param>
        ''' <param name="Count">The actual count of items to remove from this collection.</param>
        ''' <remarks>No examples.</remarks>
        Public Overloads Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            ' Removes exactly Count items. RemoveRange throws if Index and Count do not fit within
            ' the list.
            InnerList.RemoveRange(Index, Count)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' A list of Direct3D textures. It closes the gap on removal, so later indexes shift down by
    ''' one.
    ''' </summary>
    Public Class TextureCollection
        Inherits CollectionBase
        Implements IDisposable

#Region "Start up"
        Public Sub New()
        End Sub
#End Region

#Region "Swap"

        Public Overloads Sub Swap(ByVal Item1 As Texture, ByVal Item2 As Texture)
            Dim i1, i2 As Integer
            i1 = IndexOf(Item1)
            i2 = IndexOf(Item2)
            If i1 < 0 Or i1 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Item1", "The item was not previosly added to this collection.")
            If i2 < 0 Or i2 > (Count - 1) Then Throw New ArgumentOutOfRangeException("Item2", "The item was not previosly added to this collection.")
            If i1 = i2 Then Exit Sub
            Swap(i1, i2)
        End Sub

        Public Overloads Sub Swap(ByVal Index1 As Integer, ByVal Index2 As Integer)
            If Index1 < 0 Or Index1 > (Count - 1) Then _
                Throw New ArgumentOutOfRangeException("Index1")
            If Index2 < 0 Or Index2 > (Count - 1) Then _
                Throw New ArgumentOutOfRangeException("Index2")
            If Index1 = Index2 Then Exit Sub
            Dim iLow, iHi As Integer
            iLow = CType(IIf(Index1 < Index2, Index1, Index2), Integer)
            iHi = CType(IIf(Index1 > Index2, Index1, Index2), Integer)
            Dim tmpIlow As Texture = Item(iLow)
            Dim tmpIhi As Texture = Item(iHi)
            ' Same order as in TrackCollection.Swap: high removal first, low insert first.
            Me.Remove(iHi)
            Me.Remove(iLow)
            Me.Insert(iLow, tmpIhi)
            Me.Insert(iHi, tmpIlow)
        End Sub
#End Region

#Region "IDisposable"
        ''' <summary>
        ''' To release resources used whilst in run.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' This only empties the list. The textures are not disposed here, so whoever created
            ' them still has to dispose them.
            Clear()
        End Sub
#End Region

#Region "Methods"
        Public Function Add(ByVal Item As Texture) As Integer
            Return InnerList.Add(Item)
        End Function

        Public Shadows Function IndexOf(ByVal Item As Texture) As Integer
            Return InnerList.IndexOf(Item)
        End Function

        Public Sub Insert(ByVal Index As Integer, ByVal Item As Texture)
            InnerList.Insert(Index, Item)
        End Sub

        Default Public Overloads Property Item(ByVal Index As Integer) As Texture
            Get
                Return CType(InnerList.Item(Index), Texture)
            End Get
            Set(ByVal Value As Texture)
                InnerList.Item(Index) = Value
            End Set
        End Property

        Public Overloads Sub Remove(ByVal Item As Texture)
            ' ArrayList.Remove removes only the first match and does nothing if the texture is
            ' absent.
            InnerList.Remove(Item)
        End Sub

        Public Overloads Sub Remove(ByVal Index As Integer)
            InnerList.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' Removes a range of items from this collection.
        ''' </summary>
        ''' <param name="Index">The index to start from.</param>
        ''' <param name="Count">The actual count of items to remove from this collection.</param>
        ''' <remarks>No examples.</remarks>
        Public Overloads Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            InnerList.RemoveRange(Index, Count)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The same sparse free-slot array as XMLDebugLogFileWriterCollection, holding Texture
    ''' references. Indexes stay stable until removal or Clear, and Count includes free slots.
    ''' </summary>
    Public Class SimpleTextureCollection
        Private mobjItems As Texture()
        Private mintActualCount As Integer = 0
#Region "Start up"
        Public Sub New()
        End Sub
#End Region

#Region "Private Helper Functions"
        ''' <summary>
        ''' Finds the first free spot in the array. Encapsulating the search routine havles the duplicate code.
        ''' </summary>
        Private Function FirstFreeIndex() As Integer
            Dim i As Integer
            For i = 0 To mobjItems.Length - 1
                If mobjItems(i) Is Nothing Then Return i
            Next
            Return -1
        End Function

#End Region

#Region "Methods"
        Public Function Add(ByVal Item As Texture) As Integer
            If Item Is Nothing Then Throw New ArgumentNullException("Item")
            Dim i As Integer
            If mobjItems Is Nothing Then
                ReDim mobjItems(0)
                i = 0
            Else
                i = FirstFreeIndex()
                'End of the array
                If i = -1 Then
                    ' Passing the old length as the new upper bound grows the array by one slot.
                    ReDim Preserve mobjItems(mobjItems.Length)
                    i = mobjItems.Length - 1
                End If
            End If
            mintActualCount += 1
            mobjItems(i) = Item 'Objects are refrences by default
            Return i
        End Function
        ''' <summary>
        ''' Clears the whole array.
        ''' </summary>
        Public Sub Clear()
            ' Only the references are dropped; the textures are not disposed here.
            Erase mobjItems
            mobjItems = Nothing
            mintActualCount = 0
        End Sub
#End Region

#Region "Properties"

        Default Public Property Item(ByVal Index As Integer) As Texture
            Get
                If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
                If Index < 0 Then Throw New ArgumentOutOfRangeException
                If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                Return mobjItems(Index)
            End Get
            Set(ByVal Value As Texture)
                If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
                If Index < 0 Then Throw New ArgumentOutOfRangeException
                If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                'Mantian our actual count.
                If mobjItems(Index) Is Nothing Then
                    'Are we adding ?
                    If Not Value Is Nothing Then mintActualCount += 1
                Else
                    'Are we remving ?
                    If Value Is Nothing Then mintActualCount -= 1
                End If
                mobjItems(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' The array count includes spaces free in the array.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                If Not mobjItems Is Nothing Then
                    Return mobjItems.Length
                Else
                    Return 0
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the number of items acually added to the collection and not removed.
        ''' </summary>
        Public ReadOnly Property ActualCount() As Integer
            Get
                Return mintActualCount
            End Get
        End Property
#End Region

#Region "Removal Methods"
        Public Sub Remove(ByVal Index As Integer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            If Not mobjItems(Index) Is Nothing Then mintActualCount -= 1
            mobjItems(Index) = Nothing
        End Sub
        Public Sub Remove(ByVal Indexs() As Integer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            Dim i As Integer
            For i = Indexs.GetLowerBound(0) To Indexs.GetUpperBound(0)
                If Indexs(i) < 0 Then Throw New ArgumentOutOfRangeException
                If Indexs(i) > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                If Not mobjItems(Indexs(i)) Is Nothing Then mintActualCount -= 1
                mobjItems(Indexs(i)) = Nothing
            Next
        End Sub
        Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            If Index + Count > mobjItems.Length Then Throw New ArgumentException
            Dim i As Integer
            For i = Index To Index + Count - 1
                If Not mobjItems(i) Is Nothing Then mintActualCount -= 1
                mobjItems(i) = Nothing
            Next
        End Sub
        Public Sub Remove(ByVal Item As Texture)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            Dim i As Integer
            ' Only the first matching slot is freed.
            i = Array.IndexOf(mobjItems, Item)
            If i = -1 Then Throw New ArgumentOutOfRangeException
            If Not mobjItems(i) Is Nothing Then mintActualCount -= 1
            mobjItems(i) = Nothing
        End Sub
#End Region
    End Class
End Namespace
#End Region
