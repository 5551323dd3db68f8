' Opens a window, builds a Direct3D device on it and draws a wireframe box whose scale follows a
' keyed Vector3 track. The form's Load handler creates the timer, device, camera and mesh, and
' fills the tracks through SetupAnimations. It then stays in a render loop until the form is
' destroyed. Each frame samples Animation.Update with the time captured at the end of the previous
' frame, sets the result as the world scaling and presents the scene.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports CALNOTIX.Libs

Public Class Form1

    Shared Sub Main()
        ' Load runs the render loop until the window is closed, so Show returns only then and
        ' no message loop is needed after it.
        Call New Form1().Show()
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim mobjTimer As GameToolsR2.HiResGameTimer
    Dim Cam As DX9Tools.Camera
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        mobjTimer = New GameToolsR2.HiResGameTimer

        Dim Dev As New DX9Tools.DX9Graphics(Me, 0)
        Dev.Device.RenderState.FillMode = FillMode.WireFrame
        Cam = New DX9Tools.Camera(Dev)
        ' Width / Height is floating division, so the ratio keeps its fraction.
        Cam.AspectRatio = Me.ClientSize.Width / Me.ClientSize.Height

        Dim Box As Mesh

        Box = Mesh.Box(Dev.Device, 50, 50, 50)

        Dim ST As V3Track
        Dim RT As V3Track


        ' The parameters are ByRef because SetupAnimations creates both tracks itself.
        SetupAnimations(ST, RT)

        ' Shows the window and pumps pending messages before the loop starts, since Load
        ' itself never returns to the message loop.
        ' Visible already reads True while Load runs, so it is cleared first for Show to map the
        ' window.
        Me.Visible = False
        Me.Show()
        Application.DoEvents()
        Me.Focus()
        mobjTimer.CaptureTime()

        ' Starting both tracks at the time just captured makes the first key begin at zero elapsed
        ' time.
        ST.BaseTime = mobjTimer.LastCapturedTime
        RT.BaseTime = mobjTimer.LastCapturedTime

        Do While Me.Created
            Dev.Clear()

            Dev.Device.BeginScene()

            Dim matWorld As Matrix
            matWorld = Matrix.Identity
            ' The track's Vector3 is used as the X, Y and Z scale factors for the box.
            matWorld.Multiply(Matrix.Scaling(Animation.Update(ST, mobjTimer.LastCapturedTime)))



            '.Render Objects()
            Dev.Device.SetTransform(TransformType.World, matWorld)
            Box.DrawSubset(0)

            '.Exit Render
            Dev.Device.EndScene()

            Dev.Present()

            ' The time captured here is the one that the next iteration samples.
            mobjTimer.CaptureTime()

            ' DoEvents lets the window handle input and closing. Once the form is destroyed,
            ' Created turns False and the loop ends.
            Application.DoEvents()

        Loop

    End Sub
    ''' <summary>
    ''' Fills ST with 23 keys and creates RT with none. The values pulse the X scale to 2 and back
    ''' nine times, then pulse Y and Z once each. The last key returns to (1,1,1), which matches key
    ''' 0 for the wrap.
    ''' </summary>
    Private Sub SetupAnimations(ByRef ST As V3Track, ByRef RT As V3Track)
        ST = New V3Track
        Dim i As Integer
        Dim lngTempTime As Long

        ' Key times accumulate 210 ms of ticks per key, so key n holds (n + 1) times that amount.
        ' Animation.Update reads Time as a segment length, so the first segment lasts 210 ms, the
        ' second 420 ms, and each later one 210 ms longer than the one before.
        lngTempTime = GameToolsR2.GameTimer.MilliToTicks(210)

        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(2, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)


        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 2, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 2)))
        lngTempTime += GameToolsR2.GameTimer.MilliToTicks(210)
        ST.Add(New DX9Tools.Animation.KeyVector3(lngTempTime, New Vector3(1, 1, 1)))

        RT = New V3Track
    End Sub
End Class
