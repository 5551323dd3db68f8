' Stores Camera objects in a sparse array whose slot numbers never shift. Add fills the lowest
' empty slot or grows the array by one, and every Remove overload only sets slots to Nothing.
' Count reports the array length including empty slots. ActualCount is a separate tally of filled
' slots that Add, the indexer setter, Clear and each Remove keep in step. Before the first Add and
' after Clear the array is Nothing, so the indexer and each Remove throw
' ArgumentOutOfRangeException.
Imports Microsoft.VisualBasic.CompilerServices
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace Collections

#Region " Simple..Collection "

    Public Class SimpleCameraCollection
#Region " Datamembers "

        Private mobjItems() As Camera
        ''' <summary>
        ''' Must equal the number of non-Nothing slots. Any new code that writes mobjItems has to
        ''' adjust it as well.
        ''' </summary>
        Private mintActualCount As Integer = 0

#End Region
#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region
#Region " Methods "

        ''' <summary>
        ''' Scans from slot 0, so the lowest hole is reused first. The caller must make sure the
        ''' array exists, as Add does.
        ''' </summary>
        Private Function FirstFreeIndex() As Integer
            Dim mintIndex As Integer

            For mintIndex = 0 To mobjItems.Length - 1
                If mobjItems(mintIndex) Is Nothing Then Return mintIndex
            Next
            'no free index found.
            Return -1
        End Function
        Public Function Add(ByVal Item As Camera) As Integer
            If Item Is Nothing Then Throw New ArgumentNullException("Item")
            Dim mintIndex As Integer
            If mobjItems Is Nothing Then
                ReDim Preserve mobjItems(0)
                mintIndex = 0
            Else
                mintIndex = FirstFreeIndex()
                If mintIndex = -1 Then
                    'no free index, grow the array
                    ReDim Preserve mobjItems(mobjItems.Length)
                    mintIndex = mobjItems.Length - 1
                End If
            End If
            ' Example: adding A, B and C returns 0, 1 and 2. After Remove(1), Count is still 3 and
            ' ActualCount is 2, and the next Add returns 1.
            mintActualCount += 1
            mobjItems(mintIndex) = Item
            Return mintIndex
        End Function
        Public Sub Clear()
            Erase mobjItems
            mobjItems = Nothing
            mintActualCount = 0
        End Sub

#End Region
#Region " Properties "

        Default Public Property Item(ByVal Index As Integer) As Camera
            Get
                If mobjItems Is Nothing = True Then Throw New ArgumentOutOfRangeException()
                If Index < 0 Then Throw New ArgumentOutOfRangeException()
                If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                Return mobjItems(Index)
            End Get
            Set(ByVal Value As Camera)
                If mobjItems Is Nothing = True Then Throw New ArgumentOutOfRangeException()
                If Index < 0 Then Throw New ArgumentOutOfRangeException()
                If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
                ' The setter can only replace a slot inside the existing array; it never grows it.
                ' The tally moves only when a slot turns from empty to filled or back.
                If mobjItems(Index) Is Nothing Then
                    If Value Is Nothing = False Then mintActualCount += 1
                Else
                    If Value Is Nothing Then mintActualCount -= 1
                End If
                mobjItems(Index) = Value
            End Set
        End Property
        ReadOnly Property Count() As Integer
            Get
                If Not mobjItems Is Nothing = True Then Return mobjItems.Length Else Return 0
            End Get
        End Property
        ReadOnly Property ActualCount() As Integer
            Get
                Return mintActualCount
            End Get
        End Property

#End Region
#Region " Subs "

        Public Sub Remove(ByVal Index As Integer)
            If mobjItems Is Nothing = True Then Throw New ArgumentOutOfRangeException()
            If Index < 0 Then Throw New ArgumentOutOfRangeException()
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException
            If Not mobjItems(Index) Is Nothing Then mintActualCount -= 1
            mobjItems(Index) = Nothing
        End Sub
        Public Sub Remove(ByVal Indexs() As Integer)
            If mobjItems Is Nothing = True Then Throw New ArgumentOutOfRangeException()
            Dim i As Integer
            ' Each index is checked inside the loop, so a bad entry throws after earlier entries
            ' were already cleared. A repeated index is harmless because the second visit finds
            ' Nothing.
            For i = Indexs.GetLowerBound(0) To Indexs.GetUpperBound(0)
                If Indexs(i) < 0 Then Throw New ArgumentOutOfRangeException
                If Indexs(i) > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()
                If Not mobjItems(Indexs(i)) Is Nothing Then mintActualCount -= 1
                mobjItems(Indexs(i)) = Nothing
            Next

        End Sub
        Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
            If mobjItems Is Nothing = True Then Throw New ArgumentOutOfRangeException()
            If Index < 0 Then Throw New ArgumentOutOfRangeException()
            If Index > mobjItems.Length - 1 Then Throw New ArgumentOutOfRangeException()
            ' With length 5, Remove(3, 2) clears slots 3 and 4, while Remove(3, 3) throws because
            ' 6 exceeds 5. A Count of zero or less clears nothing.
            If Index + Count > mobjItems.Length Then Throw New ArgumentException()
            Dim i As Integer
            For i = Index To Index + Count - 1
                If Not mobjItems(i) Is Nothing Then mintActualCount -= 1
                mobjItems(i) = Nothing
            Next

        End Sub
        Public Sub Remove(ByVal Item As Camera)
            If mobjItems Is Nothing = True Then Throw New ArgumentOutOfRangeException()
            Dim mintIndex As Integer

            ' Array.IndexOf returns the first slot that compares equal. Passing Nothing finds the
            ' first hole, which stays empty without changing the tally.
            mintIndex = Array.IndexOf(mobjItems, Item)
            If mintIndex = -1 Then Throw New ArgumentOutOfRangeException()
            If Not mobjItems(mintIndex) Is Nothing Then mintActualCount -= 1
            mobjItems(mintIndex) = Nothing


        End Sub

#End Region

    End Class

#End Region

End Namespace
