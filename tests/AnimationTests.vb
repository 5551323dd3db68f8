Imports Microsoft.DirectX.Direct3D
Imports DX9Animation = CALNOTIX.Libs.DX9Tools.Animation

<TestFixture()> Public Class AnimationProgramTests

    <Test(), Apartment(Threading.ApartmentState.STA)>
    Public Sub MainOpensTheWindowAndReturnsWhenItIsClosed()
        Dim Failure As Exception = Nothing
        Dim Title As String = Nothing
        Dim WasVisible As Boolean
        Dim Window As Form = Nothing
        ' With a handler attached, exceptions raised on the UI thread during Main's message loop
        ' go to Application.ThreadException, so the handler keeps them for the null check instead
        ' of losing them.
        Dim Handler As Threading.ThreadExceptionEventHandler = Sub(s, e) Failure = e.Exception
        AddHandler Application.ThreadException, Handler
        ' A WinForms timer ticks on the thread that runs Main's message loop, so after 1500 ms it
        ' can read the first open form and close it, and closing it is what lets Main return.
        Dim Closer As New Timer With {.Interval = 1500}
        AddHandler Closer.Tick, Sub()
                                    Closer.Stop()
                                    Window = Application.OpenForms(0)
                                    Title = Window.Text
                                    WasVisible = Window.Visible
                                    Window.Close()
                                End Sub
        Closer.Start()
        Dim Clock = Diagnostics.Stopwatch.StartNew()
        Animation.Form1.Main()
        RemoveHandler Application.ThreadException, Handler
        Assert.That(Failure, [Is].Null)
        ' Main blocked until the 1500 ms tick, so at least a second has passed.
        Assert.That(Clock.ElapsedMilliseconds, [Is].GreaterThanOrEqualTo(1000))
        Assert.That(Title, [Is].EqualTo("Animation Controller - Created by: X"))
        Assert.That(WasVisible, [Is].True)
        Assert.That(Window.Created, [Is].False)
    End Sub

    ''' <summary>
    ''' Only X differs between keys, and Y and Z stay 1, so each check reads a single number.
    ''' </summary>
    Private Shared Function Key(ByVal Time As Long, ByVal X As Single) As DX9Animation.KeyVector3
        Return New DX9Animation.KeyVector3(Time, New Vector3(X, 1, 1))
    End Function

    ''' <summary>
    ''' The keys each last 100, with X values of 1, 2 and 3. Time 50 is halfway from 1 to 2, giving
    ''' 1.5. At 150 key 1 blends halfway to 3, giving 2.5. At 250 key 2 is halfway back to 1, giving
    ''' 2.0. At 350 the track has wrapped to key 0 with BaseTime 300, so 50 in gives 1.5.
    ''' </summary>
    <Test()> Public Sub UpdateInterpolatesAdvancesOneKeyAndWrapsToKeyZero()
        Dim T As New Animation.V3Track
        T.Add(Key(100, 1))
        T.Add(Key(100, 2))
        T.Add(Key(100, 3))
        Assert.That(Animation.Animation.Update(T, 50).X, [Is].EqualTo(1.5F))
        Assert.That(T.CurrentKeyIndex, [Is].EqualTo(0))
        Assert.That(Animation.Animation.Update(T, 150).X, [Is].EqualTo(2.5F))
        Assert.That(T.CurrentKeyIndex, [Is].EqualTo(1))
        ' The last key blends toward key 0.
        Assert.That(Animation.Animation.Update(T, 250).X, [Is].EqualTo(2.0F))
        Assert.That(Animation.Animation.Update(T, 350).X, [Is].EqualTo(1.5F))
        Assert.That(T.CurrentKeyIndex, [Is].EqualTo(0))
        Assert.That(T.BaseTime, [Is].EqualTo(300))
    End Sub

    ''' <summary>
    ''' At 290 the track moves on only to key 1, and its blend toward 5 is clamped at the end,
    ''' giving 5.0. The next call at 290 reaches key 2 with 90 of 100 elapsed, so 5 + (1 − 5) × 0.9
    ''' = 1.4.
    ''' </summary>
    <Test()> Public Sub UpdateClampsALateFrameAndCatchesUpOneKeyPerCall()
        Dim T As New Animation.V3Track
        T.Add(Key(100, 1))
        T.Add(Key(100, 3))
        T.Add(Key(100, 5))
        Assert.That(Animation.Animation.Update(T, 290).X, [Is].EqualTo(5.0F))
        Assert.That(T.CurrentKeyIndex, [Is].EqualTo(1))
        Assert.That(Animation.Animation.Update(T, 290).X, [Is].EqualTo(1.4F).Within(0.0001F))
    End Sub

    ''' <summary>
    ''' V3Track accepts only KeyVector3 keys. Other key types throw on Add and on Insert and are not
    ''' stored.
    ''' </summary>
    <Test()> Public Sub EmptyTrackGivesZeroAndOtherKeysAreRefused()
        Dim T As New Animation.V3Track
        Dim V As Vector3 = Animation.Animation.Update(T, 1000)
        Assert.That(New Single() {V.X, V.Y, V.Z}, [Is].EqualTo(New Single() {0, 0, 0}))
        Assert.Throws(Of InvalidCastException)(Sub() T.Add(New DX9Animation.KeyColor(100, 5)))
        Assert.Throws(Of InvalidCastException)(Sub() T.Insert(0, New DX9Animation.KeyMatrix(100)))
        Assert.That(T.Count, [Is].EqualTo(0))
    End Sub

    ''' <summary>
    ''' Both objects read the time through the Clock delegate, so setting Now steps time by hand.
    ''' With X keys of 1 and 3, time 50 gives an X scale (M11) of 2.
    ''' </summary>
    <Test()> Public Sub CustomAniBuildsTheLerpedScalingOfItsTracks()
        Dim Now As Long = 50
        Dim Clock As Animation.GetTheTime = Function() Now
        Dim Ani As New Animation.CustomAni(Clock)
        Dim Track As New Animation.CustomTrack(Clock)
        Track.Add(Key(100, 1))
        Track.Add(Key(100, 3))
        Ani.Add(Track)
        Ani.UpdateTracks()
        Assert.That(Ani.BuildMatrix().M11, [Is].EqualTo(2.0F))
        Now = 150
        Ani.UpdateTracks()
        Assert.That(Track.CurrentKeyIndex, [Is].EqualTo(1))
        Assert.That(Track.BaseTime, [Is].EqualTo(150))
        ' After the last key the scale heads back to key 0.
        Now = 200
        ' BuildMatrix uses the clock even without another UpdateTracks. At 200, key 1 is halfway
        ' from 3 back to 1, so M11 is 2 and the other diagonal entries stay 1.
        Dim M As Matrix = Ani.BuildMatrix()
        Assert.That(New Single() {M.M11, M.M22, M.M33, M.M44}, [Is].EqualTo(New Single() {2, 1, 1, 1}))
        Now = 300
        Ani.UpdateTracks()
        Assert.That(Track.CurrentKeyIndex, [Is].EqualTo(0))
        Track.Enabled = False
        Assert.That(Ani.BuildMatrix(), [Is].EqualTo(Matrix.Identity))
    End Sub

End Class
