' Keeps GUI elements in a slot array where removing an item leaves an empty slot instead of
' closing the gap, so indices handed out stay valid. Add fills the first empty slot or grows the
' array by one, Item reads and replaces slots by index, and the Remove overloads empty slots by
' index, range, index list or reference. Count reports slots and ActualCount the non-empty ones,
' which every writer keeps in step.
Namespace GUI

Public Class GUICollection

    Private mobjItems As IGUI()

    Private mintActualCount As Integer = 0

    ''' <summary>
    ''' Linear scan; -1 means every slot is filled.
    ''' </summary>
    Private Function FirstFreeIndex() As Integer

        Dim lngI As Integer

        For lngI = 0 To mobjItems.Length - 1
            If mobjItems(lngI) Is Nothing Then
                Return lngI
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' With slots [A, Nothing, C] Add returns 1; with [A, B, C] the array grows to four slots and
    ''' Add returns 3.
    ''' </summary>
    Public Function Add(ByVal Item As IGUI) As Integer

        Dim lngIndex As Integer

        If Item Is Nothing Then Throw New ArgumentNullException(NameOf(Item))

        'If this is the first object in the collection
        If mobjItems Is Nothing Then

            ReDim mobjItems(0)

            lngIndex = 0

        Else

            'get the first free location in array
            lngIndex = FirstFreeIndex()

            'if the array is full 
            If lngIndex = -1 Then

                'resize the array
                ReDim Preserve mobjItems(mobjItems.Length)

                'get the index for the new obect 
                lngIndex = mobjItems.Length - 1
            End If

        End If

        'increment the actual count
        mintActualCount += 1

        'insert the object
        mobjItems(lngIndex) = Item

        ' return the index 
        Return lngIndex

    End Function

    Public Sub Clear()

        ' After Clear, Count returns 0, and Item and Remove throw until the next Add.
        Erase mobjItems

        'just in case it shows
        'up in intellesence
        mobjItems = Nothing
        mintActualCount = 0

    End Sub

    Default Public Property Item(ByVal Index As Integer) As IGUI

        Get

            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException()
            If Index < 0 Then Throw New ArgumentOutOfRangeException()
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()

            Return mobjItems(Index)

        End Get

        Set(value As IGUI)

            If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException()
            If Index < 0 Then Throw New ArgumentOutOfRangeException()
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()

            'update the count if its already not clear
            If mobjItems(Index) Is Nothing Then
                ' Keeps ActualCount equal to the number of non-empty slots: filling an empty slot
                ' adds one, emptying a filled one subtracts one, and replacing one item with
                ' another leaves it unchanged.
                If value IsNot Nothing Then mintActualCount += 1
            Else
                If value Is Nothing Then mintActualCount -= 1
            End If

            'now replace the data
            mobjItems(Index) = value

        End Set

    End Property

    ReadOnly Property Count As Integer

        Get
            If mobjItems Is Nothing Then
                ' Nothing converts to 0 for an Integer, so an empty or cleared collection reports
                ' 0 slots.
                Return Nothing
            Else
                Return mobjItems.Length
            End If
        End Get

    End Property

    ReadOnly Property ActualCount As Integer
        Get
            Return mintActualCount
        End Get
    End Property

    Public Sub Remove(Index As Integer)

        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException()
        If Index < 0 Then Throw New ArgumentOutOfRangeException()
        If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()

        ' Removing an already empty slot is allowed and leaves the count alone.
        If mobjItems(Index) IsNot Nothing Then mintActualCount -= 1

        mobjItems(Index) = Nothing

    End Sub

    Public Sub Remove(Indexs() As Integer)

        Dim i As Integer

        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException()

        ' Each index is checked as it is reached, so indices before a bad one are already cleared
        ' when the exception is thrown; a repeated index finds its slot empty and does not change
        ' the count again.
        For i = Indexs.GetLowerBound(0) To Indexs.GetUpperBound(0)

            If Indexs(i) < 0 Then Throw New ArgumentOutOfRangeException()
            If Indexs(i) > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()

            If mobjItems(Indexs(i)) IsNot Nothing Then mintActualCount -= 1

            mobjItems(Indexs(i)) = Nothing

        Next

    End Sub

    Public Sub Remove(Index As Integer, Count As Integer)

        Dim i As Integer

        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException()
        If Index < 0 Then Throw New ArgumentOutOfRangeException()
        If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()
        ' With 5 slots, Index 3 and Count 2 clear slots 3 and 4, while Count 3 throws; a Count of
        ' zero or less clears nothing.
        If Index + Count > mobjItems.Length Then Throw New ArgumentException()

        For i = Index To Index + Count - 1

            If mobjItems(i) IsNot Nothing Then mintActualCount -= 1

            mobjItems(i) = Nothing

        Next

    End Sub

    Public Sub Remove(Item As IGUI)

        Dim lngIndex As Int32

        If mobjItems Is Nothing Then Throw New ArgumentOutOfRangeException()

        ' Finds only the first slot holding the item, so an item added twice needs two calls.
        lngIndex = Array.IndexOf(mobjItems, Item)
        If lngIndex = -1 Then Throw New ArgumentOutOfRangeException()

        If mobjItems(lngIndex) IsNot Nothing Then mintActualCount -= 1

        mobjItems(lngIndex) = Nothing

    End Sub

End Class

End Namespace
