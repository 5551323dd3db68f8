Imports CALNOTIX.Libs.GameToolsR2

<TestFixture()> Public Class GameToolsTests

    <Test()> Public Sub GameTimerConvertsTicksAndCapturesTheClock()
        ' One millisecond is 10,000 ticks, so 1000 ms gives 10,000,000. 19,999 ticks is 1.9999 ms
        ' and comes back as 1, so the conversion truncates.
        Assert.That(GameTimer.MilliToTicks(1000), [Is].EqualTo(10000000L))
        Assert.That(GameTimer.TicksToMilli(19999), [Is].EqualTo(1L))
        Dim T As New GameTimer
        Threading.Thread.Sleep(20)
        ' The check below compares LastCapturedTime with DateTime.Now ticks. It holds only if the
        ' capture records a DateTime tick count taken moments earlier.
        T.CaptureTime()
        Assert.That(GameTimer.TicksToMilli(DateTime.Now.Ticks - T.LastCapturedTime), [Is].InRange(0L, 1000L))
        Assert.That(T.GetCurrentTime, [Is].GreaterThanOrEqualTo(T.LastCapturedTime))
    End Sub

    <Test()> Public Sub HiResGameTimerCountsAtItsFrequency()
        Dim T As New HiResGameTimer
        T.CaptureTime()
        Dim Start As Long = T.LastCapturedTime
        Threading.Thread.Sleep(200)
        Assert.That(T.GetCurrentTime, [Is].GreaterThan(Start))
        ' After a 200 ms sleep, Duration falls between 0.15 and 1.0. That range fits seconds since
        ' the capture, with room for scheduler delay.
        Assert.That(T.Duration, [Is].InRange(0.15, 1.0))
    End Sub

    <Test()> Public Sub FPSCountsTheFramesOfEachSecond()
        Dim F As New FPS
        ' FPS stays 0 through the first second after StartFPS. The loop feeds frames at about one
        ' per 10 ms until a count appears.
        F.StartFPS()
        Dim Clock = Diagnostics.Stopwatch.StartNew()
        Dim Frames As Integer
        ' Gives up after five seconds, so a broken FPS fails instead of hanging the run.
        Do While F.FPS = 0 And Clock.ElapsedMilliseconds < 5000
            Threading.Thread.Sleep(10)
            F.NewFrame()
            Frames += 1
        Loop
        Assert.That(Clock.ElapsedMilliseconds, [Is].GreaterThanOrEqualTo(1000))
        ' After that first second, both FPS and AverageFPS equal the number of frames fed during
        ' it.
        Assert.That(F.FPS, [Is].EqualTo(Frames))
        Assert.That(F.AverageFPS, [Is].EqualTo(Frames))
        F.ResetAverageFPS()
        Assert.That(F.AverageFPS, [Is].EqualTo(0))
    End Sub

    <Test()> Public Sub PingPongBouncesOffItsBounds()
        ' From 9 with a step of 3 toward a max of 10, the move overshoots by 2. With bounce on, it
        ' reflects to 10 − 2 = 8 and turns toward min.
        Dim P As New PingPong(0, 10, 9, 3, Direction.TowardsMax, True)
        P.Update()
        Assert.That(P.Value, [Is].EqualTo(8))
        Assert.That(P.Direction, [Is].EqualTo(Direction.TowardsMin))
        ' Without the last argument, the same overshoot stops at 10.
        P = New PingPong(0, 10, 9, 3, Direction.TowardsMax)
        P.Update()
        Assert.That(P.Value, [Is].EqualTo(10))
        ' From 1 toward min, 1 − 3 = −2 reflects off 0 to 2, and the direction turns toward max.
        P = New PingPong(0, 10, 1, 3, Direction.TowardsMin, True)
        P.Update()
        Assert.That(P.Value, [Is].EqualTo(2))
        Assert.That(P.Direction, [Is].EqualTo(Direction.TowardsMax))
    End Sub

    <Test()> Public Sub PingPongRefusesValuesOutsideItsBounds()
        Dim P As PingPong
        ' Start values of −1 and 11 lie outside 0 to 10, and a step of 12 is wider than the whole
        ' range of 10.
        Assert.Throws(Of ArgumentException)(Sub() P = New PingPong(0, 10, -1, 1, Direction.TowardsMax))
        Assert.Throws(Of ArgumentException)(Sub() P = New PingPong(0, 10, 11, 1, Direction.TowardsMax))
        Assert.Throws(Of ArgumentException)(Sub() P = New PingPong(0, 10, 5, 12, Direction.TowardsMax))
        ' A Max under Min takes the value of Min.
        Assert.That(New PingPong(5, 1, 5, 0, Direction.TowardsMax).Max, [Is].EqualTo(5))
    End Sub

    <Test()> Public Sub LoopingWrapsOrJumpsToTheOtherBound()
        ' Without DoLoop the value passes the bound to 12, unclamped, and the object reports done.
        Dim L As New Looping(0, 10, 9, 3, Direction.TowardsMax)
        L.Update()
        Assert.That(L.Value, [Is].EqualTo(12))
        Assert.That(L.IsDone, [Is].True)
        ' With DoLoop the value jumps to the other bound, 0 rather than 2, and keeps running.
        L = New Looping(0, 10, 9, 3, Direction.TowardsMax) With {.DoLoop = True}
        L.Update()
        Assert.That(L.Value, [Is].EqualTo(0))
        Assert.That(L.IsDone, [Is].False)
        ' With DoWrap as well, the overshoot carries over. Since 1 − 3 is 2 below 0, the value
        ' becomes 10 − 2 = 8 and keeps its direction.
        L = New Looping(0, 10, 1, 3, Direction.TowardsMin) With {.DoLoop = True, .DoWrap = True}
        L.Update()
        Assert.That(L.Value, [Is].EqualTo(8))
        Assert.That(L.Direction, [Is].EqualTo(Direction.TowardsMin))
        L = New Looping(0, 10, 1, 3, Direction.TowardsMin)
        L.Update()
        Assert.That(L.IsDone, [Is].True)
    End Sub

    <Test()> Public Sub ParticleBoxPlacesParticlesFromItsCenterWithinItsSize()
        Dim B As New ParticleBox
        B.Max = New Vector3(1, 1, 1)
        B.Min = New Vector3(-1, -1, -1)
        B.Center = New Vector3(5, 0, 0)
        ' Particles run from Center across the box size Max − Min rather than around Center. With
        ' a size of 2 and Center (5, 0, 0), X stays in 5 to 7 while Y and Z stay in 0 to 2.
        B.SetParticleCount(100)
        B.RandomizeParticles(1)
        For Each P As Vector3 In B.GetParticles()
            Assert.That(P.X, [Is].InRange(5.0F, 7.0F))
            Assert.That(P.Y, [Is].InRange(0.0F, 2.0F))
            Assert.That(P.Z, [Is].InRange(0.0F, 2.0F))
        Next
        Dim Before As Vector3 = B.Particles(7)
        ' MoveCenter shifts both the center and the existing particles by the same vector.
        B.MoveCenter(New Vector3(0, 10, 0))
        Assert.That(B.Particles(7).Y, [Is].EqualTo(Before.Y + 10))
        Assert.That(B.Center.Y, [Is].EqualTo(10))
        ' A Min above Max on the X axis is refused.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() B.Min = New Vector3(2, 0, 0))
    End Sub

    <Test()> Public Sub ParticleBoxKeepsParticlesOutOfItsInnerBox()
        ' The outer box spans −2 to 4, −1 to 1 and 0 to 3. With Center at Min, the particles fill
        ' exactly that range, which the second assert checks.
        Dim B As New ParticleBox With {.Max = New Vector3(4, 1, 3), .Min = New Vector3(-2, -1, 0)}
        B.InnerMax = New Vector3(3, 0.5F, 2.5F)
        B.InnerMin = New Vector3(-1, -0.5F, 0.5F)
        B.Center = B.Min
        B.SetParticleCount(1000)
        B.RandomizeParticles(5)
        Dim Inside = Function(P As Vector3) New Boolean() {P.X > -1 And P.X < 3, P.Y > -0.5 And P.Y < 0.5, P.Z > 0.5 And P.Z < 2.5}
        Dim Points As Vector3() = B.GetParticles()
        ' A particle counts as inside the inner box only when it is strictly inside on all three
        ' axes, and no particle may be.
        Assert.That(Points.Count(Function(P) Inside(P).All(Function(Hit) Hit)), [Is].EqualTo(0))
        Assert.That(Points.All(Function(P) P.X >= -2 And P.X < 4 And P.Y >= -1 And P.Y < 1 And P.Z >= 0 And P.Z < 3), [Is].True)
        ' The rest of the outer box is filled: beside the inner box on every axis.
        For Axis As Integer = 0 To 2
            ' Copying the loop variable keeps the lambda from capturing the For variable itself.
            ' Each pass wants a particle inside the inner box on the other two axes yet outside it
            ' on this one.
            Dim Outside As Integer = Axis
            Assert.That(Points.Any(Function(P) Inside(P).Where(Function(Hit, i) i <> Outside).All(Function(Hit) Hit)), [Is].True)
        Next
    End Sub

    <Test()> Public Sub ParticleSpherePlacesParticlesBetweenMinAndMaxFromItsCenter()
        Dim S As New ParticleSphere With {.Min = 2, .Max = 5, .Center = New Vector3(1, 1, 1)}
        S.SetParticleCount(200)
        S.RandomizeParticles(3)
        Dim Lengths As New List(Of Double)
        For Each P As Vector3 In S.GetParticles()
            ' Each distance is measured from the center (1, 1, 1). All must lie between the radii
            ' Min 2 and Max 5, give or take rounding.
            Lengths.Add(Math.Sqrt((P.X - 1) ^ 2 + (P.Y - 1) ^ 2 + (P.Z - 1) ^ 2))
        Next
        Assert.That(Lengths, Has.All.InRange(1.999, 5.001))
        ' The directions are spread, not all along one axis.
        Dim First As Vector3 = S.Particles(0)
        Assert.That(S.GetParticles().Any(Function(P) Math.Sign(P.X - 1) <> Math.Sign(First.X - 1)), [Is].True)
    End Sub

    <Test()> Public Sub ParticleCountAndRangesAreChecked()
        Dim S As New ParticleSphere With {.Min = 1, .Max = 1}
        S.SetParticleCount(5)
        S.RandomizeParticles(0)
        Dim Kept As Vector3 = S.Particles(2)
        ' Growing the count to 8 keeps the first five particles as they were.
        S.SetParticleCount(8)
        Assert.That(S.Particles(2), [Is].EqualTo(Kept))
        Assert.That(S.NumberOfParticles, [Is].EqualTo(8))
        ' GetParticles takes a start and a count, so (2, 3) returns particles 2 to 4.
        Dim Part As Vector3() = S.GetParticles(2, 3)
        Assert.That(Part.Length, [Is].EqualTo(3))
        Assert.That(Part(0), [Is].EqualTo(Kept))
        ' Refused here are a negative start, a start equal to the count of 8, and a count of 0.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.GetParticles(-1, 1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.GetParticles(8, 1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.GetParticles(0, 0))
        ' A range one past the end is refused before any slot is touched.
        Dim All As Vector3() = S.GetParticles(0, 8)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.RandomizeParticles(6, 3, 1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.GetParticles(0, 9))
        Assert.That(S.GetParticles(), [Is].EqualTo(All))
        ' Slots 6 and 7 are the last two, so this range is accepted and particle 7 changes.
        S.RandomizeParticles(6, 2, 1)
        Assert.That(S.Particles(7), [Is].Not.EqualTo(All(7)))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.RandomizeParticles(0, 0, 1))
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.Particles(8) = Kept)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.SetParticleCount(-1))
        ' Shrinking with False drops the kept values, so particle 2 comes back as the zero vector.
        S.SetParticleCount(4, False)
        Assert.That(S.Particles(2), [Is].EqualTo(New Vector3))
    End Sub

End Class
