Imports Microsoft.DirectX.DirectDraw
Imports Microsoft.DirectX.DirectInput
Imports CALNOTIX.Libs.DX9Tools

<TestFixture(), Apartment(Threading.ApartmentState.STA)> Public Class DirectDrawTests

    ''' <summary>
    ''' The form is shown and the message queue pumped once, so its window exists and is visible at
    ''' a known place before a graphics object binds to it.
    ''' </summary>
    Private Shared Function ShownForm() As Form
        Dim F As New Form With {.ClientSize = New Size(200, 100), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    <Test()> Public Sub WindowedOutputClearsTheBackBufferAndPresentsItOntoTheScreen()
        Using F As Form = ShownForm()
            Dim G As New DX9DDGraphicsWin(F, CreateFlags.Default)
            ' Without a given size, the back buffer takes the form's 200 × 100 client size.
            Assert.That(G.BackSurface.Bitmap.Size, [Is].EqualTo(F.ClientSize))
            Assert.That(G.Device.CooperativeLevel, [Is].EqualTo(CooperativeLevelFlags.Normal))
            Assert.That(G.FrontSurface.Clipper.Window, [Is].SameAs(F))
            G.Clear(Color.Red)
            ' Only the 10 × 10 corner turns blue, and pixel (50, 50) keeps the red of the full
            ' clear.
            G.Clear(New Rectangle(0, 0, 10, 10), Color.Blue.ToArgb)
            Assert.That(G.BackSurface.Bitmap.GetPixel(50, 50).ToArgb, [Is].EqualTo(Color.Red.ToArgb))
            ' A 400 × 200 target at (300, 200) maps screen (400, 300) to back-buffer (50, 50),
            ' which is red, and screen (315, 215) to (7, 7), which is blue.
            G.DestinationRectangle = New Rectangle(300, 200, 400, 200)
            ' The pixels just left and right of the target are saved to show that Present writes
            ' only inside it.
            Dim Around = {G.FrontSurface.Bitmap.GetPixel(299, 300), G.FrontSurface.Bitmap.GetPixel(700, 300)}
            G.Present()
            ' Stretched twice as large onto the screen-sized front surface.
            Assert.That(G.FrontSurface.Bitmap.GetPixel(400, 300).ToArgb, [Is].EqualTo(Color.Red.ToArgb))
            Assert.That(G.FrontSurface.Bitmap.GetPixel(315, 215).ToArgb, [Is].EqualTo(Color.Blue.ToArgb))
            Assert.That({G.FrontSurface.Bitmap.GetPixel(299, 300), G.FrontSurface.Bitmap.GetPixel(700, 300)}, [Is].EqualTo(Around))
            G.Present(True)
            Assert.That(G.FrontSurface.Bitmap.GetPixel(305, 205).ToArgb, [Is].EqualTo(Color.Blue.ToArgb))
            G.ResizeBackBuffer(50, 40)
            Assert.That(G.BackSurface.Bitmap.Size, [Is].EqualTo(New Size(50, 40)))
            Assert.That(New DX9DDGraphicsWin(F, CreateFlags.Default, 320, 200).BackSurface.Bitmap.Size, [Is].EqualTo(New Size(320, 200)))
            Assert.That(New DX9DDGraphicsWin(F, CreateFlags.Default, New Size(96, 72)).BackSurface.Bitmap.Size, [Is].EqualTo(New Size(96, 72)))
        End Using
    End Sub

    <Test()> Public Sub FullScreenOutputSetsTheModeAndFlips()
        Using F As Form = ShownForm()
            ' Asking for 800 × 600 at 32 bits switches the display mode and takes full-screen
            ' exclusive cooperation, and the front surface then matches the screen.
            Dim G As New DX9DDGraphicsFull(F, CreateFlags.Default, 800, 600, 32)
            Assert.That(G.Device.DisplayMode, [Is].EqualTo(New Size(800, 600)))
            Assert.That(G.Device.CooperativeLevel And CooperativeLevelFlags.FullscreenExclusive, [Is].EqualTo(CooperativeLevelFlags.FullscreenExclusive))
            Assert.That(G.FrontSurface.Bitmap.Size, [Is].EqualTo(New Size(800, 600)))
            G.Clear(Color.Lime)
            ' Present flips, so the lime back buffer becomes the front one and the back buffer no
            ' longer holds lime.
            G.Present()
            Assert.That(G.FrontSurface.Bitmap.GetPixel(799, 599).ToArgb, [Is].EqualTo(Color.Lime.ToArgb))
            Assert.That(G.BackSurface.Bitmap.GetPixel(0, 0).ToArgb, [Is].Not.EqualTo(Color.Lime.ToArgb))
            ' A height of 601 gives no offered mode, and the failure carries the ModeNotAvailible
            ' code.
            Dim Err = Assert.Throws(Of Exceptions.DX9ToolsModeNotAvailible)(Sub() Call New DX9DDGraphicsFull(F, CreateFlags.Default, 800, 601, 32).Present())
            Assert.That(Err.DX9ErrorCode, [Is].EqualTo(Exceptions.DX9TErrorCode.ModeNotAvailible))
        End Using
    End Sub

    <Test()> Public Sub ALayerRebuildsItsSurface()
        Dim Layer As New DirectDrawLayer
        Dim Dev As New Device(CreateFlags.Default)
        ' Given an image, the layer's surface takes the image's size and pixels. Without one, the
        ' surface is rebuilt from SurfaceDescription, so changing its width and height first gives
        ' 5 × 6.
        Layer.ReCreateSrface(Dev, ImageFile(12, 7, Color.Navy))
        Assert.That(Layer.Surface.Bitmap.Size, [Is].EqualTo(New Size(12, 7)))
        Assert.That(Layer.Surface.Bitmap.GetPixel(3, 3).ToArgb, [Is].EqualTo(Color.Navy.ToArgb))
        Layer.SurfaceDescription.Width = 5
        Layer.SurfaceDescription.Height = 6
        Layer.ReCreateSrface(Dev)
        Assert.That(Layer.Surface.Bitmap.Size, [Is].EqualTo(New Size(5, 6)))
    End Sub

    <Test()> Public Sub KeyDownRepeatsWhileHeldAndKeyUpComesOnceOnRelease()
        Dim KB As New KBEvents
        Dim Down As New List(Of String), Up As New List(Of String)
        AddHandler KB.KeyDown, Sub(K) Down.Add(String.Join(",", K))
        AddHandler KB.KeyUp, Sub(K) Up.Add(String.Join(",", K))
        ' The keyboard holds A and Space, then Space, then nothing for two updates. KeyDown fires
        ' on every update with each held key, and KeyUp fires once for each key as it is released.
        ' The final empty update raises nothing.
        KB.Update(New KeyboardState(Key.A, Key.Space))
        KB.Update(New KeyboardState(Key.Space))
        KB.Update(New KeyboardState())
        KB.Update(New KeyboardState())
        Assert.That(Down, [Is].EqualTo(New String() {"A,Space", "Space"}))
        Assert.That(Up, [Is].EqualTo(New String() {"A", "Space"}))
        Assert.That(KB.OldState(Key.Space), [Is].False)
    End Sub

End Class
