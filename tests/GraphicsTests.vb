Imports Microsoft.DirectX.Direct3D
Imports CALNOTIX.Libs.DX9Tools
Imports CALNOTIX.Libs.DX9Tools.Exceptions

<TestFixture()> Public Class GraphicsTests

    <Test()> Public Sub EveryConstructorFormCreatesTheDevice()
        Using F As New Form With {.ClientSize = New Size(320, 200)}
            ' Built from a form alone, the back buffer takes the 320 × 200 client size in
            ' X8R8G8B8. The device gets depth buffering and linear minification on sampler 0, and
            ' each clear covers both the target and the depth buffer.
            Dim G As New DX9Graphics(F)
            Assert.That(G.Device.PresentationParameters.BackBufferWidth, [Is].EqualTo(320))
            Assert.That(G.Device.PresentationParameters.BackBufferHeight, [Is].EqualTo(200))
            Assert.That(G.Device.PresentationParameters.BackBufferFormat, [Is].EqualTo(Format.X8R8G8B8))
            Assert.That(G.Device.RenderState.ZBufferEnable, [Is].True)
            Assert.That(G.Device.SamplerState(0).MinFilter, [Is].EqualTo(TextureFilter.Linear))
            Assert.That(G.ClearFlags, [Is].EqualTo(ClearFlags.Target Or ClearFlags.ZBuffer))
            ' A handle with either a Size or a width and height sets the back buffer the same way.
            Assert.That(New DX9Graphics(F.Handle, New Size(64, 32)).PresentParameters.BackBufferHeight, [Is].EqualTo(32))
            Assert.That(New DX9Graphics(F.Handle, 64, 32).PresentParameters.SwapEffect, [Is].EqualTo(SwapEffect.Discard))
            ' Adding a format chooses that back-buffer format and SwapEffect.Copy instead of
            ' Discard.
            Dim M As New DX9Graphics(F, 800, 600, Format.R5G6B5)
            Assert.That(M.PresentParameters.BackBufferFormat, [Is].EqualTo(Format.R5G6B5))
            Assert.That(M.PresentParameters.SwapEffect, [Is].EqualTo(SwapEffect.Copy))
            Assert.That(New DX9Graphics(F.Handle, 640, 480, Format.X8R8G8B8).PresentParameters.EnableAutoDepthStencil, [Is].True)
        End Using
    End Sub

    <Test()> Public Sub AModeTheAdapterDoesNotListIsRefused()
        ' 123 × 45 is not an adapter mode. The failure surfaces as DX9ToolsBaseError, which wraps
        ' a DX9ToolsModeNotAvailible carrying its code.
        Dim Err = Assert.Throws(Of DX9ToolsBaseError)(Sub() Call New DX9Graphics(IntPtr.Zero, 123, 45, Format.X8R8G8B8).Dispose())
        Assert.That(Err.InnerException, [Is].TypeOf(Of DX9ToolsModeNotAvailible))
        Assert.That(CType(Err.InnerException, DX9ToolsModeNotAvailible).DX9ErrorCode, [Is].EqualTo(DX9TErrorCode.ModeNotAvailible))
        ' A bit depth of 3 also fails with the base error.
        Assert.Throws(Of DX9ToolsBaseError)(Sub() Call New DX9Graphics(IntPtr.Zero, 64, 32, 3).Dispose())
    End Sub

    <Test()> Public Sub SceneCallsReachTheDevice()
        Dim G As New DX9Graphics(IntPtr.Zero, 64, 32)
        G.BeginScene()
        G.EndScene()
        G.BeginScene(Color.Red, 0.5F, 1)
        G.EndScene(False)
        G.Present(New Rectangle(0, 0, 8, 8), True)
        G.BeginScene(False)
        G.EndScene(IntPtr.Zero)
        G.Clear(&HFF00FF)
        ' Four of the calls could clear and four could present, yet each count is three, so one
        ' call of each kind does not reach the device. The three BeginScene calls give three
        ' scenes.
        Assert.That(G.Device.Clears, [Is].EqualTo(3))
        Assert.That(G.Device.Scenes, [Is].EqualTo(3))
        Assert.That(G.Device.Presents, [Is].EqualTo(3))
    End Sub

    <Test()> Public Sub PresentParametersAreLockedWhileTheDeviceExists()
        Dim G As New DX9Graphics(IntPtr.Zero, 64, 32)
        Assert.Throws(Of DX9ToolsCanNotSetPresentParameters)(Sub() G.PresentParameters = New PresentParameters)
        ' Dispose releases the device and drops the parameters, and a second Dispose does not
        ' throw. After that the parameters can be set again, but Present has no device and throws
        ' NullReferenceException.
        G.Dispose()
        Assert.That(G.Device, [Is].Null)
        Assert.That(G.PresentParameters, [Is].Null)
        G.Dispose()
        G.PresentParameters = New PresentParameters With {.BackBufferWidth = 5}
        Assert.That(G.PresentParameters.BackBufferWidth, [Is].EqualTo(5))
        Assert.Throws(Of NullReferenceException)(Sub() G.Present())
    End Sub

    <Test()> Public Sub CameraAppliesItsDefaultViewAndProjection()
        Dim G As New DX9Graphics(IntPtr.Zero, 64, 32)
        Dim C As New Camera(G)
        ' The default view has no rotation and puts the eye 100 units from the look-at along Z, so
        ' M11 and M33 are 1 and M43 is 100.
        Dim View As Matrix = G.Device.GetTransform(TransformType.View)
        Assert.That(View.M11, [Is].EqualTo(1.0F))
        Assert.That(View.M33, [Is].EqualTo(1.0F))
        Assert.That(View.M43, [Is].EqualTo(100.0F))
        ' The projection entries fit a 90° field of view (M11 = 1 at aspect 1), a near plane of 1
        ' and a far plane of 1000. That gives M33 = 1000 / 999 and M43 = −1000 / 999.
        Dim Proj As Matrix = G.Device.GetTransform(TransformType.Projection)
        Assert.That(Proj.M11, [Is].EqualTo(1.0F).Within(0.00001F))
        Assert.That(Proj.M33, [Is].EqualTo(1000.0F / 999.0F).Within(0.00001F))
        Assert.That(Proj.M34, [Is].EqualTo(1.0F))
        Assert.That(Proj.M43, [Is].EqualTo(-1000.0F / 999.0F).Within(0.00001F))
        ' An aspect ratio of 2 halves the X scale to 0.5, and the device's projection changes at
        ' once.
        C.AspectRatio = 2
        Assert.That(G.Device.GetTransform(TransformType.Projection).M11, [Is].EqualTo(0.5F).Within(0.00001F))
        Assert.That(C.GetRotation(), [Is].EqualTo(New Vector3(0, 90, 0)))
    End Sub

    <Test()> Public Sub CameraSettersRotationAndReset()
        Dim C As New Camera(New DX9Graphics(IntPtr.Zero, 64, 32))
        ' The flags pick which parts take 5, so X and Z become 5 while Y stays 0. The view then
        ' sits √50 ≈ 7.0711 from the look-at at the origin.
        C.SetPosition(SetVector.X Or SetVector.Z, 5)
        Assert.That(C.Position, [Is].EqualTo(New Vector3(5, 0, 5)))
        Assert.That(C.Device.GetTransform(TransformType.View).M43, [Is].EqualTo(7.0711F).Within(0.0001F))
        ' With AutoUpdateView off, SetLookAt leaves the device's view unchanged.
        C.AutoUpdateView = False
        C.SetLookAt(1, 2, 3)
        Assert.That(C.Device.GetTransform(TransformType.View).M43, [Is].EqualTo(7.0711F).Within(0.0001F))
        C.Reset(True)
        ' A quarter turn of yaw (in degrees) swings the look-at from straight ahead (+Z) to the
        ' right (+X); the up vector stays a direction of length 1.
        C.AutoUpdateView = True
        C.Rotate(New Vector3(90, 0, 0), True)
        Assert.That(New Single() {C.LookAt.X, C.LookAt.Y, C.LookAt.Z}, [Is].EqualTo(New Single() {100, 0, -100}).Within(0.001F))
        Assert.That(New Single() {C.Orientation.X, C.Orientation.Y, C.Orientation.Z}, [Is].EqualTo(New Single() {0, 1, 0}).Within(0.001F))
        Assert.That(C.Device.GetTransform(TransformType.View).M13, [Is].EqualTo(1.0F).Within(0.001F))
        C.SetLookAt(100, 0, -100)
        Assert.That(C.GetRotation(Orientation.XZ), [Is].EqualTo(0))
        C.SetLookAt(-100, 0, -200)
        ' Angles come back in the range 0 to 360 degrees, as 225 rather than −135.
        Assert.That(C.GetRotation(Orientation.XZ), [Is].EqualTo(225))
        C.Reset()
        ' Reset() without True puts the look-at back at the origin.
        Assert.That(C.LookAt, [Is].EqualTo(New Vector3(0, 0, 0)))
        ' A camera refuses a null device at construction.
        Assert.Throws(Of ArgumentNullException)(Sub() Call New Camera(CType(Nothing, Device)).Dispose())
    End Sub

    <Test()> Public Sub ModeAvailibleChecksTheAdapterModes()
        ' The integer overloads read 32 and 16 as bit depths. A SizeF width of 799.6 still matches
        ' the 800-wide mode.
        Assert.That(GeneralHelpers.ModeAvailible(0, 800, 600, 32), [Is].True)
        Assert.That(GeneralHelpers.ModeAvailible(0, New Size(640, 480), 16), [Is].True)
        Assert.That(GeneralHelpers.ModeAvailible(0, New SizeF(799.6F, 600), Format.X8R8G8B8), [Is].True)
        ' 800 × 601 is not offered, and neither is A8R8G8B8 at 800 × 600. 24 bits is not a depth
        ' this overload takes, so it throws rather than returning False.
        Assert.That(GeneralHelpers.ModeAvailible(0, 800, 601, 32), [Is].False)
        Assert.That(GeneralHelpers.ModeAvailible(0, 800, 600, Format.A8R8G8B8), [Is].False)
        Assert.Throws(Of ArgumentException)(Sub() GeneralHelpers.ModeAvailible(0, 800, 600, 24))
        Dim DD As New Microsoft.DirectX.DirectDraw.Device(Microsoft.DirectX.DirectDraw.CreateFlags.Default)
        ' The DirectDraw overload needs a device and answers False for 24 bits instead of
        ' throwing.
        Assert.That(GeneralHelpers.ModeAvailible(DD, 1024, 768, 16), [Is].True)
        Assert.That(GeneralHelpers.ModeAvailible(DD, 1024, 768, 24), [Is].False)
        Assert.Throws(Of DX9ToolsDDDeviceIsNothing)(Sub() GeneralHelpers.ModeAvailible(CType(Nothing, Microsoft.DirectX.DirectDraw.Device), 1024, 768, 16))
    End Sub

    <Test()> Public Sub TheTraceLogRecordsTheLibrarysEntries()
        Dim File As String = IO.Path.GetTempFileName()
        Dim Writer As New XMLDebugLogFileWriter(File, Guid.NewGuid())
        Trace.Listeners.Add(Writer)
        ' The listener is removed and closed in Finally even if construction throws. That way it
        ' gets no entries from later tests, and its file is complete before it is loaded.
        Try
            Call New DX9Graphics(IntPtr.Zero, 64, 32).Dispose()
        Finally
            Trace.Listeners.Remove(Writer)
            Writer.Close()
        End Try
        Dim Log As New Xml.XmlDocument
        Log.Load(File)
        Assert.That(Log.DocumentElement.Name, [Is].EqualTo("CALNOTIXDebugLogV1"))
        ' The first Entering entry names the DX9Graphics constructor, and a DataDump records the
        ' adapter as 0.
        Assert.That(Log.SelectSingleNode("/*/Entering/Message").InnerText, [Is].EqualTo("CALNOTIX.Libs.DX9Tools.DX9Graphics.New"))
        Assert.That(Log.SelectSingleNode("/*/DataDump[Data/VaribleName='Adapter']/Data/Value").InnerText, [Is].EqualTo("0"))
        Assert.That(Log.SelectNodes("/*/Information").Count, [Is].GreaterThan(0))
        ' Equal Entering and Exiting counts show that each method logging its entry also logs its
        ' exit.
        Assert.That(Log.SelectNodes("/*/Exiting").Count, [Is].EqualTo(Log.SelectNodes("/*/Entering").Count))
        IO.File.Delete(File)
    End Sub

End Class
