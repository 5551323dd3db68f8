Imports Microsoft.DirectX
Imports CALNOTIX.Libs

''' <summary>The libraries used as a caller would: a device and camera on a form, a panel, a bounce.</summary>
Module Example

    Sub Main()
        Using Window As New Form With {.ClientSize = New Size(320, 240)}
            Dim Graphics As New DX9Tools.DX9Graphics(Window)
            ' 320 / 240 is the form's client width over its height, about 1.33, so the camera's
            ' aspect ratio matches the 320 by 240 client area.
            Dim Cam As New DX9Tools.Camera(Graphics) With {.AspectRatio = 320 / 240}
            Cam.SetPosition(0, 50, -100)
            ' M41, M42 and M43 form the fourth row of a Direct3D row-vector matrix, the row that
            ' holds the view's translation.
            Console.WriteLine("Camera at (0, 50, -100) looking at the origin: rotation {0}, view row 4 = ({1:0.##}, {2:0.##}, {3:0.##})",
                              Cam.GetRotation(DX9Tools.Orientation.ZY), Cam.View.M41, Cam.View.M42, Cam.View.M43)

            Dim Panel As New DX9Tools.GUI.GUI(New Rectangle(10, 10, 120, 30), Color.SteelBlue, 1)
            Panel.AddChild(New DX9Tools.GUI.GUI(New Rectangle(15, 15, 20, 20), Color.White))
            Panel.Width = 200
            Graphics.BeginScene()
            Panel.Render(Graphics.Device)
            Graphics.EndScene()
            Dim Corner = Panel.Vertexes(DX9Tools.GUI.VertexIndex.BottomRight)
            Console.WriteLine("Panel rendered with {0} child: bottom-right corner at ({1}, {2}), texture ({3}, {4})",
                              Panel.ChildCount, Corner.X, Corner.Y, Corner.Tu, Corner.Tv)
            ' Disposed inside the Using block, so the graphics object is released before the form
            ' it was created on.
            Graphics.Dispose()
        End Using

        Dim Bounce As New GameToolsR2.PingPong(0, 10, 6, 3, GameToolsR2.Direction.TowardsMax, True)
        Dim Steps As New List(Of Single)
        ' Six updates, each value read after its update, so Steps holds the first six positions
        ' after the starting value.
        For i As Integer = 1 To 6
            Bounce.Update()
            Steps.Add(Bounce.Value)
        Next
        Console.WriteLine("PingPong 0..10 from 6 by 3: {0}", String.Join(", ", Steps))
        Console.WriteLine("250 ms = {0} ticks", GameToolsR2.GameTimer.MilliToTicks(250))

        Dim Timer As New GameToolsR2.HiResGameTimer
        Threading.Thread.Sleep(100)
        Console.WriteLine("HiResGameTimer measured a 100 ms sleep as {0:0.000} s", Timer.Duration)
    End Sub

End Module
