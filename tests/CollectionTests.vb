Imports Microsoft.DirectX.Direct3D
Imports CALNOTIX.Libs.DX9Tools
Imports CALNOTIX.Libs.DX9Tools.Animation
Imports CALNOTIX.Libs.DX9Tools.Collections

<TestFixture()> Public Class CollectionTests

    ''' <summary>
    ''' Reads back the Time of each key in list order, so a test can check the order by time alone.
    ''' </summary>
    Private Shared Function Keys(ByVal T As Track) As Long()
        Return Enumerable.Range(0, T.Count).Select(Function(i) T(i).Time).ToArray()
    End Function

    ''' <summary>
    ''' Track takes keys of every type here, with times 1 to 5. CurrentKeyIndex and BaseTime are set
    ''' first to show that editing the keys leaves them as they were.
    ''' </summary>
    <Test()> Public Sub TrackSwapsAndRemovesKeysButKeepsItsPlaybackState()
        Dim T As New Track With {.CurrentKeyIndex = 2, .BaseTime = 50}
        Dim K As IKey() = {New KeyVector3(1), New KeyColor(2L, Color.Red), New KeyMatrix(3), New KeyPRS3(4), New KeyTextureState(5)}
        For Each Key In K
            T.Add(Key)
        Next
        ' The indices name positions before any removal, so times 2 and 4 go and 1, 3, 5 remain.
        ' Removing index 1 and then index 3 of the shortened list would have dropped 5 instead.
        T.Remove(New Integer() {1, 3})
        Assert.That(Keys(T), [Is].EqualTo(New Long() {1, 3, 5}))
        T.Swap(K(0), K(4))
        Assert.That(Keys(T), [Is].EqualTo(New Long() {5, 3, 1}))
        T.Swap(2, 1)
        Assert.That(Keys(T), [Is].EqualTo(New Long() {5, 1, 3}))
        ' K(1) was removed, so it has no position and the swap is refused. Index 3 is past the
        ' last of the three keys.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() T.Swap(K(0), K(1)))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() T.Swap(0, 3))
        Assert.That(New Long() {T.CurrentKeyIndex, T.BaseTime}, [Is].EqualTo(New Long() {2, 50}))
        T.Dispose()
        Assert.That(T.Count, [Is].EqualTo(0))
    End Sub

    <Test()> Public Sub ControllersAndKeyListsSwapByMovingBothItems()
        Dim C As New AnimationController
        ' Each track's BaseTime equals its starting position, which identifies it after the swaps.
        Dim Tracks = Enumerable.Range(0, 5).Select(Function(i) New Track With {.BaseTime = i}).ToArray()
        For Each T In Tracks
            C.Add(T)
        Next
        C.Swap(1, 4)
        Assert.That(Enumerable.Range(0, 5).Select(Function(i) C(i).BaseTime), [Is].EqualTo(New Long() {0, 4, 2, 3, 1}))
        C.Swap(Tracks(0), Tracks(3))
        Assert.That(C(0), [Is].SameAs(Tracks(3)))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() C.Swap(Tracks(0), New Track))
        ' Remove takes a start and a count: three tracks from index 1 leave two.
        C.Remove(1, 3)
        Assert.That(C.Count, [Is].EqualTo(2))
        Dim Strip As New AnimatedStripCollection
        ' Frame i has its source rectangle at X = 8i, so frame 2's is at 16. Frame 0 holds zero
        ' for both times.
        Dim Frames = Enumerable.Range(0, 3).Select(Function(i) New AnimatedStripItem(i * 100L, i * 50L, New Rectangle(i * 8, 0, 8, 8))).ToArray()
        For Each F In Frames
            Strip.Add(F)
        Next
        Strip.Swap(Frames(0), Frames(2))
        Assert.That(Strip(0).SourceRectangle.X, [Is].EqualTo(16))
        Assert.That(Strip(2).LastTime, [Is].EqualTo(0))
        Dim L As New IKeyCollection
        Dim A As New KeyColor(1L, 1), B As New KeyColor(2L, 2)
        L.Add(A) : L.Add(B)
        L.Swap(A, B)
        Assert.That(L.IndexOf(A), [Is].EqualTo(1))
        Dim Tc As New TrackCollection
        Tc.Add(Tracks(1)) : Tc.Add(Tracks(2))
        Tc.Swap(0, 1)
        Assert.That(Tc(0), [Is].SameAs(Tracks(2)))
    End Sub

    <Test()> Public Sub ListCollectionsSwapAndCloseGaps()
        Dim Dev As Device = NewDevice()
        Dim M = Enumerable.Range(0, 4).Select(Function(i) Mesh.Box(Dev, 1, 1, 1)).ToArray()
        Dim L As New MeshCollection
        For Each Item In M
            L.Add(Item)
        Next
        ' Swapping by item exchanges the first and last meshes. Remove(1) then closes the gap, so
        ' M(2) moves to index 1.
        L.Swap(M(3), M(0))
        Assert.That(New Object() {L(0), L(3)}, [Is].EqualTo(New Object() {M(3), M(0)}))
        L.Remove(1)
        Assert.That(L(1), [Is].SameAs(M(2)))
        Dim Cams As New CameraCollection
        Dim C1 As New Camera, C2 As New Camera
        Cams.Add(C1) : Cams.Add(C2)
        Cams.Swap(0, 1)
        Assert.That(Cams(0), [Is].SameAs(C2))
    End Sub

    ''' <summary>
    ''' These collections leave a Nothing slot when an item is removed. Count keeps the number of
    ''' slots while ActualCount counts only held items, so removing M(1) gives 3 and 2.
    ''' </summary>
    <Test()> Public Sub SparseCollectionsReuseFreedSlotsAndCountWhatTheyHold()
        Dim Dev As Device = NewDevice()
        Dim M = Enumerable.Range(0, 3).Select(Function(i) Mesh.Box(Dev, 1, 1, 1)).ToArray()
        Dim S As New SimpleMeshCollection
        For Each Item In M
            S.Add(Item)
        Next
        S.Remove(M(1))
        Assert.That(New Integer() {S.Count, S.ActualCount}, [Is].EqualTo(New Integer() {3, 2}))
        ' Add fills the first free slot, returning 1, and appends only when no slot is free,
        ' returning 3.
        Assert.That(S.Add(M(1)), [Is].EqualTo(1))
        Assert.That(S.Add(Mesh.Box(Dev, 1, 1, 1)), [Is].EqualTo(3))
        ' Clearing slot 0 through the indexer also frees it, leaving four slots with three held.
        S(0) = Nothing
        Assert.That(S.ActualCount, [Is].EqualTo(3))
        ' M(0) is no longer held, so removing it is out of range. Slot 4 lies past the four slots
        ' 0 to 3.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.Remove(M(0)))
        Assert.Throws(Of ArgumentNullException)(Sub() S.Add(Nothing))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S(4) = M(0))
        S.Clear()
        Assert.That(New Integer() {S.Count, S.ActualCount}, [Is].EqualTo(New Integer() {0, 0}))
        Dim Layers As New DirectDrawLayerCollection
        Dim L1 As New DirectDrawLayer, L2 As New DirectDrawLayer
        Layers.Add(L1) : Layers.Add(L2)
        Layers.Remove(0)
        ' Slot 0 is reused even though L2 is already held in slot 1, so the same layer sits in two
        ' slots.
        Assert.That(Layers.Add(L2), [Is].EqualTo(0))
        Assert.That(Layers.ActualCount, [Is].EqualTo(2))
        ' A removed range may include slots that are already empty: slot 1 is cleared first, and
        ' Remove(0, 2) then covers it again.
        Layers.Remove(1, 1) : Layers.Remove(0, 2)
        Assert.That(Layers.ActualCount, [Is].EqualTo(0))
    End Sub

    <Test()> Public Sub SparseRemoveOfARangeClearsExactlyThatRange()
        Dim Cams = Enumerable.Range(0, 5).Select(Function(i) New Camera).ToArray()
        Dim S As New SimpleCameraCollection
        For Each Item In Cams
            S.Add(Item)
        Next
        ' Remove(1, 2) clears two slots starting at slot 1 and leaves the later items where they
        ' are, so three are still held. Remove(3, 2) then clears the last two.
        S.Remove(1, 2)
        Assert.That(Enumerable.Range(0, 5).Select(Function(i) S(i) Is Nothing), [Is].EqualTo(New Boolean() {False, True, True, False, False}))
        Assert.That(S.ActualCount, [Is].EqualTo(3))
        S.Remove(3, 2)
        Assert.That(New Object() {S(3), S(4), S.ActualCount}, [Is].EqualTo(New Object() {Nothing, Nothing, 1}))
        ' A range of 2 starting at slot 4 would reach slot 5 of a five-slot collection.
        Assert.Throws(Of ArgumentException)(Sub() S.Remove(4, 2))
    End Sub

End Class
