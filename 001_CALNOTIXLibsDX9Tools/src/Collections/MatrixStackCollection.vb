' Keeps MatrixStackItem objects in an array where each item holds a fixed index. Removal leaves a
' Nothing gap, and Add fills the lowest gap before extending the array by a single slot. Count
' reports the array length with gaps included, while ActualCount reports only occupied slots;
' every member that fills or empties a slot moves mintActualCount in step. After Clear the array
' is gone, so Item and Remove throw ArgumentOutOfRangeException until something is added again.
Namespace Collections
Public Class MatrixStackCollection
    ''' <summary>
    ''' Nothing before the first Add and after Clear; inside the array, Nothing marks a reusable
    ''' slot.
    ''' </summary>
    Private mobjItems() As MatrixStackItem
    ''' <summary>
    ''' Occupied-slot count. Add rejects Nothing, so a Nothing entry always means an empty slot, and
    ''' this number never exceeds the array length.
    ''' </summary>
    Private mintActualCount As Integer = 0

    ''' <summary>
    ''' Returns the lowest empty slot, or -1 when every slot is taken, which tells Add to extend the
    ''' array.
    ''' </summary>
    Private Function FirstFreeIndex() As Integer
        Dim lngIndex As Integer

        'Find the first free object in the array
        For lngIndex = 0 To mobjItems.Length - 1
            If mobjItems(lngIndex) Is Nothing = True Then Return lngIndex
        Next

        Return -1 'the arraylist is full, so any call to FirstFreeIndex will obligate a redim on the array
    End Function

    Public Function Add(ByVal Item As MatrixStackItem) As Integer
        Dim IIndex As Integer
        If Item Is Nothing Then Throw New ArgumentNullException("Item")

        'if we don't have a single object, create the array
        If mobjItems Is Nothing Then
            ReDim mobjItems(0)
            IIndex = 0
        Else
            ' Reuses a gap first: with [X, Nothing, Z], the new item takes index 1.
            IIndex = FirstFreeIndex()
            If IIndex = -1 Then
                ' The new upper bound equals the old length, so the array grows by one and keeps
                ' its contents; a full 2-slot array becomes 3 slots, and the item lands at index
                ' 2. Every add into a full array copies the whole array.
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

    Default Public Property Item(ByVal Index As Integer) As MatrixStackItem
        Get
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            ' A slot that was emptied reads back as Nothing.
            Return mobjItems(Index)
        End Get
        Set(ByVal Value As MatrixStackItem)
            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
            If Index < 0 Then Throw New ArgumentOutOfRangeException
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException

            ' Only a change between empty and filled moves the count; overwriting one item with
            ' another, or Nothing with Nothing, leaves it as it is. Assigning to an index beyond
            ' the array throws, so the setter never extends it.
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
                ' Counts empty slots too; use ActualCount for the number of stored items.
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
        ' Leaves a gap instead of shifting, so later indexes stay valid.
        mobjItems(Index) = Nothing
    End Sub

    Public Sub Remove(ByVal Indexs() As Integer)
        Dim intI As Integer
        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException

        ' Indexes are checked one at a time, so an invalid entry throws only after the earlier
        ' ones were emptied. Repeating an index lowers the count once.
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
        ' Checked before the loop, so a bad range changes nothing. With 4 slots, Index 1 and Count
        ' 3 empty slots 1 to 3, while Count 4 makes 5 > 4 and throws ArgumentException. A Count of
        ' 0 or less empties nothing.
        If Index + Count > mobjItems.Length Then Throw New ArgumentException

        For lngIndex = Index To Index + Count - 1
            If Not mobjItems(lngIndex) Is Nothing Then mintActualCount = mintActualCount - 1
            mobjItems(lngIndex) = Nothing
        Next lngIndex
    End Sub

    Public Sub Remove(ByVal Item As MatrixStackItem)
        Dim IIndex As Integer
        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException
        ' Matches the first equal slot. Given Nothing, it finds an empty slot and changes nothing,
        ' or throws when no slot is empty.
        IIndex = Array.IndexOf(mobjItems, Item)

        If IIndex = -1 Then Throw New ArgumentOutOfRangeException

        If Not mobjItems(IIndex) Is Nothing Then mintActualCount = mintActualCount - 1
        mobjItems(IIndex) = Nothing
    End Sub
End Class
End Namespace
