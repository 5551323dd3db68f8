' Stores DirectDrawLayer objects in a sparse array where each layer keeps its index for as long as
' it stays. Removing a layer only blanks its slot, and Add refills the first blank slot before
' growing the array by one. Two counts are kept apart: Count is the array length including blank
' slots, and ActualCount is the number of slots that hold a layer. Every member that fills or
' blanks a slot adjusts mintActualCount to keep the two consistent. Clear drops the array
' altogether, after which indexed access throws until the next Add.
Namespace Collections
Public Class DirectDrawLayerCollection
    ''' <summary>
    ''' Nothing until the first Add and again after Clear; a Nothing slot inside the array marks a
    ''' free position.
    ''' </summary>
    Private mobjItems() As DirectDrawLayer
    ''' <summary>
    ''' Number of non-Nothing slots, which never exceeds mobjItems.Length.
    ''' </summary>
    Private mintActualCount As Integer = 0

    ''' <summary>
    ''' Linear scan from slot 0, so new layers reuse the lowest blank position; it is only called
    ''' from Add once the array exists.
    ''' </summary>
    Private Function FirstFreeIndex() As Integer
        Dim lngIndex As Integer

        'Find the first free object in the array
        For lngIndex = 0 To mobjItems.Length - 1
            If mobjItems(lngIndex) Is Nothing = True Then Return lngIndex
        Next

        Return -1 'the arraylist is full, so any call to FirstFreeIndex will obligate a redim on the array
    End Function

    Public Function Add(ByVal Item As DirectDrawLayer) As Integer
        Dim IIndex As Integer
        If Item Is Nothing Then Throw New ArgumentNullException("Item")

        'if we don't have a single object, create the array
        If mobjItems Is Nothing Then
            ReDim mobjItems(0)
            IIndex = 0
        Else
            ' Example: after adding A and B and then removing index 0, the array is [Nothing, B],
            ' so the next layer goes to slot 0 rather than growing the array.
            IIndex = FirstFreeIndex()
            If IIndex = -1 Then
                ' ReDim Preserve with the old length as the new upper bound grows the array by
                ' exactly one slot and keeps the existing entries; a full array of length 3
                ' becomes length 4, and the layer goes in slot 3.
                ReDim Preserve mobjItems(mobjItems.Length)
                IIndex = mobjItems.Length - 1
            End If 'if iindex=-1
        End If 'if mobjItems is nothing

        'actual count must be increased
        mintActualCount = mintActualCount + 1

        'asign object
        mobjItems(IIndex) = Item

        'return the index
        Return IIndex
    End Function

    Public Sub Clear()
        'clearing the collection is as easy as eliminating the array
        Erase mobjItems
        mobjItems = Nothing
        'reset counter
        mintActualCount = 0
    End Sub

    Default Public Property Item(ByVal Index As Integer) As DirectDrawLayer
        Get
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            ' Reading a blank slot inside the range returns Nothing rather than throwing.
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            Return mobjItems(Index)
        End Get
        Set(ByVal Value As DirectDrawLayer)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException

            ' Counts only transitions: blank to layer adds one, layer to blank subtracts one, and
            ' replacing one layer with another leaves ActualCount unchanged. The setter cannot
            ' grow the array, so a layer past the end needs Add.
            If mobjItems(Index) Is Nothing = True Then
                'adding an item
                If Value Is Nothing = False Then mintActualCount = mintActualCount + 1
            Else
                'removing an item
                If Value Is Nothing = True Then mintActualCount = mintActualCount - 1
            End If 'if removing or adding

            mobjItems(Index) = Value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            If mobjItems Is Nothing Then
                Return 0
            Else
                ' Includes blank slots, so a loop from 0 to Count - 1 must expect Nothing entries;
                ' ActualCount gives the number of layers.
                Return mobjItems.Length
            End If
        End Get
    End Property

    Public ReadOnly Property ActualCount() As Integer
        Get
            Return mintActualCount
        End Get
    End Property

    Public Sub Remove(ByVal Index As Integer)
        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
        If Index < 0 Then Throw New ArgumentOutOfRangeException
        If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
        If Not mobjItems(Index) Is Nothing Then mintActualCount = mintActualCount - 1
        ' The slot is blanked rather than removed, so the other layers keep their indexes.
        mobjItems(Index) = Nothing
    End Sub

    Public Sub Remove(ByVal Indexs() As Integer)
        Dim intI As Integer
        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException

        ' Each index is checked inside the loop, so a bad one throws after earlier slots are
        ' already blanked. A repeated index decrements ActualCount once, because the second visit
        ' finds Nothing.
        For intI = Indexs.GetLowerBound(0) To Indexs.GetUpperBound(0)
            If Indexs(intI) < 0 Then Throw New ArgumentOutOfRangeException
            If Indexs(intI) > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            If Not mobjItems(Indexs(intI)) Is Nothing Then mintActualCount = mintActualCount - 1
            mobjItems(Indexs(intI)) = Nothing
        Next intI
    End Sub

    Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
        Dim lngIndex As Integer 'index to make the comparing

        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
        If Index < 0 Then Throw New ArgumentOutOfRangeException
        If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
        ' The whole range is validated before anything changes. With 5 slots, Index 3 and Count 2
        ' blank slots 3 and 4, while Count 3 gives 6 > 5 and throws. A Count of zero or less
        ' passes and blanks nothing.
        If Index + Count > mobjItems.Length Then Throw New ArgumentException

        For lngIndex = Index To Index + Count - 1
            If Not mobjItems(lngIndex) Is Nothing Then mintActualCount = mintActualCount - 1
            mobjItems(lngIndex) = Nothing
        Next lngIndex
    End Sub

    Public Sub Remove(ByVal Item As DirectDrawLayer)
        Dim IIndex As Integer
        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
        ' Array.IndexOf finds the first slot equal to Item. Passing Nothing matches a blank slot,
        ' which is left blank with no change to the count; if there is no blank slot, the call
        ' throws.
        IIndex = Array.IndexOf(mobjItems, Item)

        If IIndex = -1 Then Throw New ArgumentOutOfRangeException

        If Not mobjItems(IIndex) Is Nothing Then mintActualCount = mintActualCount - 1
        mobjItems(IIndex) = Nothing
    End Sub
End Class
End Namespace
