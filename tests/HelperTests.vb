Imports Microsoft.DirectX.Direct3D
Imports CALNOTIX.Libs.DX9Tools
Imports CALNOTIX.Libs.DX9Tools.Collections

<TestFixture()> Public Class HelperTests

    Private Shared Sub AssertNear(ByVal Expected As Vector3, ByVal Actual As Vector3)
        Assert.That(New Single() {Actual.X, Actual.Y, Actual.Z}, [Is].EqualTo(New Single() {Expected.X, Expected.Y, Expected.Z}).Within(0.0001F))
    End Sub

    <Test()> Public Sub MathHelpersMeasureMoveAndRotate()
        Assert.That(MathHelpers.Distance(New Vector2(0, 0), New Vector2(3, 4)), [Is].EqualTo(5.0F))
        Assert.That(MathHelpers.Distance(New Vector3(1, 1, 1), New Vector3(3, 3, 2)), [Is].EqualTo(3.0F))
        Dim P As PointF
        MathHelpers.Displacement(New PointF(1, 1), 5, 0, P)
        Assert.That(P, [Is].EqualTo(New PointF(6, 1)))
        Assert.That(MathHelpers.Displacement(Displacement.Y, 2, CSng(Math.PI / 2)), [Is].EqualTo(2.0F).Within(0.0001F))
        ' Yaw turns about Y, pitch about X, roll about Z; each quarter turn around the axis point.
        Dim Axis As New Vector3(1, 1, 1)
        AssertNear(New Vector3(3, 1, 1), MathHelpers.RotateAroundAxis(Axis, New Vector3(1, 1, 3), New Vector3(CSng(Math.PI / 2), 0, 0)))
        AssertNear(New Vector3(1, 1, 3), MathHelpers.RotateAroundAxis(Axis, New Vector3(1, 3, 1), New Vector3(0, CSng(Math.PI / 2), 0)))
        AssertNear(New Vector3(1, 3, 1), MathHelpers.RotateAroundAxis(Axis, New Vector3(3, 1, 1), New Vector3(0, 0, CSng(Math.PI / 2))))
        ' Roll comes first, then pitch, then yaw.
        AssertNear(New Vector3(3, 1, 1), MathHelpers.RotateAroundAxis(Axis, New Vector3(3, 1, 1), New Vector3(CSng(Math.PI / 2), CSng(Math.PI / 2), CSng(Math.PI / 2))))
    End Sub

    <Test()> Public Sub GeoHelpersBuildEllipsesAndRectangleCorners()
        Dim V As Vector2() = Nothing
        GeoHelpers.GenerateEllipsePoints(New RectangleF(10, 20, 30, 40), V)
        Assert.That(V.Length, [Is].EqualTo(360))
        ' The centre is the rectangle's location and the radii are its Right and Bottom.
        Assert.That(V(0), [Is].EqualTo(New Vector2(50, 20)))
        Assert.That(V(90).X, [Is].EqualTo(10.0F).Within(0.001F))
        Assert.That(V(90).Y, [Is].EqualTo(80.0F).Within(0.001F))
        Dim Pts As Point() = Nothing
        GeoHelpers.GenerateEllipsePoints(New RectangleF(0, 0, 10, 10), Pts)
        Assert.That(Pts(180), [Is].EqualTo(New Point(-10, 0)))
        Dim V3 As Vector3() = Nothing
        GeoHelpers.GenerateEllipsePoints(New RectangleF(0, 0, 2, 3), Orientation.ZY, V3)
        AssertNear(New Vector3(0, 0, 2), V3(0))
        AssertNear(New Vector3(0, 3, 0), V3(90))
        Dim Corners As Vector3() = GeoHelpers.Vector3FromRectangle(New RectangleF(1, 2, 3, 4))
        Assert.That(Corners, [Is].EqualTo(New Vector3() {New Vector3(1, 6, 0), New Vector3(4, 6, 0), New Vector3(1, 2, 0), New Vector3(4, 2, 0)}))
    End Sub

    <Test()> Public Sub ConversionAndLightHelpers()
        Assert.That(Conversion.Vector2ToPoint(New Vector2(2.5F, 3.5F)), [Is].EqualTo(New Point(2, 4)))
        Assert.That(Conversion.PointFToVector2(New PointF(1.5F, 2)), [Is].EqualTo(New Vector2(1.5F, 2)))
        Dim L As Light = LightHelpers.CreateDirectionalLight(Color.Red, Direction.Y Or Direction.Z)
        Assert.That(L.Type, [Is].EqualTo(LightType.Directional))
        Assert.That(L.Direction, [Is].EqualTo(New Vector3(0, -1, 0)))
        Assert.That(L.Diffuse, [Is].EqualTo(Color.Red))
        Assert.That(LightHelpers.CreateDirectionalLight(Color.Red, Direction.None).Direction, [Is].EqualTo(New Vector3(0, 0, -1)))
        Assert.That(LightHelpers.CreateDirectionalLight(Color.Red, Direction.X).Direction, [Is].EqualTo(New Vector3(-1, 0, 0)))
    End Sub

    <Test()> Public Sub UVMathRestrictionAndViewport()
        Dim UV As Vector2() = GeneralHelpers.UVFromRectangle(New Size(256, 128), New Rectangle(64, 32, 64, 64))
        Assert.That(UV, [Is].EqualTo(New Vector2() {New Vector2(0.25F, 0.75F), New Vector2(0.25F, 0.25F), New Vector2(0.5F, 0.75F), New Vector2(0.5F, 0.25F)}))
        Assert.That(GeneralHelpers.UVFromPoint(0, 0, 0, 0), [Is].EqualTo(New Vector2(0, 0)))
        Assert.That(GeneralHelpers.RestrictVector2(New Vector2(300, -5), New RectangleF(0, 0, 256, 128)), [Is].EqualTo(New Vector2(256, 0)))
        Assert.That(GeneralHelpers.RestrictVector2(New Vector2(5, 50), New Point(10, 10), New Size(20, 20)), [Is].EqualTo(New Vector2(10, 30)))
        Dim VP As Viewport = GeneralHelpers.CreateViewport(1, 2, 3, 4, 0.5F, 1)
        Assert.That(New Single() {VP.X, VP.Y, VP.Width, VP.Height, VP.MinZ, VP.MaxZ}, [Is].EqualTo(New Single() {1, 2, 3, 4, 0.5F, 1}))
    End Sub

    Private Shared Function Item(ByVal F As MatrixFunction, ByVal M As Matrix) As MatrixStackItem
        Return New MatrixStackItem With {.Function = F, .Matrix = M}
    End Function

    <Test()> Public Sub BuildMatrixStackCombinesTheItemsInOrder()
        Dim Stack As New MatrixStackCollection
        Stack.Add(Item(MatrixFunction.Multiply, Matrix.Translation(New Vector3(1, 2, 3))))
        Dim Freed As Integer = Stack.Add(Item(MatrixFunction.Add, Matrix.Identity))
        Stack.Add(Item(MatrixFunction.Multiply, Matrix.Scaling(New Vector3(2, 2, 2))))
        Stack.Remove(Freed)
        ' Removing the empty slot again leaves the count of held items alone.
        Stack.Remove(Freed, 1) : Stack.Remove(New Integer() {Freed})
        Dim M As Matrix = GeneralHelpers.BuildMatrixStack(Stack)
        ' Translate then scale: the translation is scaled too.
        Assert.That(New Single() {M.M11, M.M41, M.M42, M.M43, M.M44}, [Is].EqualTo(New Single() {2, 2, 4, 6, 1}))
        Stack.Add(Item(MatrixFunction.Add, Matrix.Identity))
        M = GeneralHelpers.BuildMatrixStack(Stack, Matrix.Scaling(New Vector3(3, 3, 3)))
        ' The new item takes the freed slot, between the translation and the scaling.
        Assert.That(New Single() {M.M11, M.M22, M.M41, M.M44}, [Is].EqualTo(New Single() {8, 8, 2, 2}))
        Stack.Add(Item(MatrixFunction.Invert, Matrix.Scaling(New Vector3(4, 4, 4))))
        Assert.That(GeneralHelpers.BuildMatrixStack(Stack).M33, [Is].EqualTo(0.25F))
        Assert.That(GeneralHelpers.BuildMatrixStack(New MatrixStackCollection, Matrix.Scaling(New Vector3(3, 3, 3))), [Is].EqualTo(Matrix.Identity))
        Assert.Throws(Of ArgumentNullException)(Sub() GeneralHelpers.BuildMatrixStack(Nothing))
    End Sub

    <Test()> Public Sub TextureStatesRoundTripThroughTheirFile()
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim States As New TextureStates
        With States.TextureState(2)
            .ColorOperation = TextureOperation.Modulate
            .AlphaArgument1 = TextureArgument.TextureColor
            .BumpEnvironmentMaterial01 = 0.5F
            .ConstantColor = Color.FromArgb(10, 20, 30, 40)
            .TextureCoordinateIndex = 3
        End With
        GeneralHelpers.SaveTextureStates(File, States)
        Dim Loaded As TextureState = GeneralHelpers.LoadTextureState(File, 2)
        Assert.That(Loaded.ColorOperation, [Is].EqualTo(TextureOperation.Modulate))
        Assert.That(Loaded.AlphaArgument1, [Is].EqualTo(TextureArgument.TextureColor))
        Assert.That(Loaded.BumpEnvironmentMaterial01, [Is].EqualTo(0.5F))
        Assert.That(Loaded.ConstantColor.ToArgb, [Is].EqualTo(Color.FromArgb(10, 20, 30, 40).ToArgb))
        Assert.That(Loaded.TextureCoordinateIndex, [Is].EqualTo(3))
        Assert.That(GeneralHelpers.LoadTextureState(File, 7), [Is].Not.Null)
        GeneralHelpers.SaveTextureState(File, 5, States.TextureState(2))
        Assert.That(GeneralHelpers.LoadTextureState(File, 5).TextureCoordinateIndex, [Is].EqualTo(3))
        Assert.That(GeneralHelpers.LoadTextureState(File, 2), [Is].Null)
        IO.File.Delete(File)
    End Sub

End Class
