Imports Microsoft.DirectX.Direct3D
Imports CALNOTIX.Libs.DX9Tools
Imports CALNOTIX.Libs.DX9Tools.GUI
Imports Panels = CALNOTIX.Libs.DX9Tools.GUI
Imports CALNOTIX.Libs.DX9Tools.Sprites

<TestFixture()> Public Class GuiTests

    <Test()> Public Sub APanelHasItsCornersAtItsBounds()
        Dim P As New Panels.GUI(New Rectangle(10, 20, 100, 50), Color.Red, 1)
        Dim TL = P.Vertexes(VertexIndex.TopLeft), BR = P.Vertexes(VertexIndex.BottomRight)
        Assert.That(New Single() {TL.X, TL.Y, TL.Tu, TL.Tv, TL.Rhw}, [Is].EqualTo(New Single() {10, 20, 0, 0, 1}))
        Assert.That(New Single() {BR.X, BR.Y, BR.Tu, BR.Tv}, [Is].EqualTo(New Single() {110, 70, 1, 1}))
        Assert.That(P.Vertexes(VertexIndex.TopRight).Tu, [Is].EqualTo(1.0F))
        Assert.That(P.Vertexes(VertexIndex.BottomLeft).Tv, [Is].EqualTo(1.0F))
        Assert.That(BR.Color, [Is].EqualTo(Color.Red.ToArgb))
        Assert.That(New Single() {P.Left, P.Top, P.Width, P.Height}, [Is].EqualTo(New Single() {10, 20, 100, 50}))
        Dim T As New GUITextured(New Point(1, 2), New Size(3, 4), Color.Blue, 0)
        Assert.That(New Single() {T.Vertexes(VertexIndex.BottomRight).X, T.Vertexes(VertexIndex.BottomRight).Y}, [Is].EqualTo(New Single() {4, 6}))
        Dim I As New GUIIndexed(5, 6, 7, 8)
        Assert.That(New Single() {I.Width, I.Height, I.Vertexes(VertexIndex.BottomLeft).Y}, [Is].EqualTo(New Single() {7, 8, 14}))
    End Sub

    <Test()> Public Sub SettersMoveTheRightCorners()
        Dim P As New Panels.GUI(New Rectangle(10, 20, 100, 50))
        P.Left = 5
        Assert.That(New Single() {P.Width, P.Vertexes(VertexIndex.BottomLeft).X, P.Vertexes(VertexIndex.TopRight).X}, [Is].EqualTo(New Single() {105, 5, 110}))
        P.Top = 30
        Assert.That(P.Height, [Is].EqualTo(40.0F))
        P.SetVertexData(New Size(30, 40))
        Assert.That(New Single() {P.Vertexes(VertexIndex.BottomRight).X, P.Vertexes(VertexIndex.BottomRight).Y}, [Is].EqualTo(New Single() {35, 70}))
        P.SetVertexData(VertexIndex.TopRight, 0.25F, 0.5F)
        Assert.That(New Single() {P.Vertexes(VertexIndex.TopRight).Tu, P.Vertexes(VertexIndex.TopRight).Tv}, [Is].EqualTo(New Single() {0.25F, 0.5F}))
        P.SetVertexData(Color.Green)
        Assert.That(P.Vertexes(VertexIndex.BottomLeft).Color, [Is].EqualTo(Color.Green.ToArgb))
        Dim T As New GUITextured
        T.SetVertexData(New Point(10, 10), New Size(20, 5))
        T.SetVertexData(2.0F)
        Assert.That(New Single() {T.Left, T.Top, T.Width, T.Height, T.Vertexes(VertexIndex.BottomRight).Rhw}, [Is].EqualTo(New Single() {10, 10, 20, 5, 2}))
    End Sub

    <Test()> Public Sub ChildrenKeepTheirSlots()
        Dim P As New Panels.GUI
        Dim A As New Panels.GUI, B As New GUITextured, C As New GUIIndexed
        Assert.That(P.AddChild(A), [Is].EqualTo(0))
        Assert.That(P.AddChild(B), [Is].EqualTo(1))
        P.Remove(A)
        Assert.That(P.Child(1), [Is].SameAs(B))
        Assert.That(P.AddChild(C), [Is].EqualTo(0))
        Assert.That(P.ChildCount, [Is].EqualTo(2))
        Dim Col As New GUICollection
        Col.Add(A) : Col.Add(B) : Col.Add(C)
        Col.Remove(0, 2)
        Assert.That(New Integer() {Col.Count, Col.ActualCount}, [Is].EqualTo(New Integer() {3, 1}))
        Col(1) = A
        Assert.That(Col.ActualCount, [Is].EqualTo(2))
        Assert.Throws(Of ArgumentException)(Sub() Col.Remove(2, 2))
        Assert.Throws(Of ArgumentNullException)(Sub() Col.Add(Nothing))
    End Sub

    <Test()> Public Sub RenderSetsTheStagesAndDrawsThePanelAndItsChildren()
        Dim Dev As Device = NewDevice()
        Dim Tex As Texture = NewTexture(8)
        Dim Textured As New GUITextured
        Textured.Texture(TextureStage.Bump) = Tex
        Dim Indexed As New GUIIndexed
        Indexed.TextureIndex(3) = 7
        Dim Asked As New List(Of Integer)
        Indexed.RequestTextureCallback = Function(Index)
                                             Asked.Add(Index)
                                             Return If(Index = 7, Tex, Nothing)
                                         End Function
        Dim Panel As New Panels.GUI
        Panel.AddChild(Textured)
        Textured.AddChild(Indexed)
        Textured.Remove(Textured.AddChild(New Panels.GUI))
        Dev.SetTexture(5, Tex)
        Panel.Render(Dev)
        Assert.That(Dev.Draws, [Is].EqualTo(3))
        ' The indexed panel was drawn last: only its stage 3 has a texture.
        Assert.That(Enumerable.Range(0, 8).Select(Function(S) Dev.GetTexture(S) IsNot Nothing), [Is].EqualTo(New Boolean() {False, False, False, True, False, False, False, False}))
        Assert.That(Asked, [Is].EqualTo(New Integer() {-1, -1, -1, 7, -1, -1, -1, -1}))
        Textured.Render(Dev, False)
        Assert.That(Dev.GetTexture(1), [Is].SameAs(Tex))
        Assert.That(Dev.Draws, [Is].EqualTo(4))
        Panel.Render(Dev, False)
        Assert.That(Dev.GetTexture(1), [Is].Null)
        Indexed.RequestTextureCallback = Nothing
        Indexed.Render(Dev)
        Assert.That(Dev.GetTexture(3), [Is].Null)
    End Sub

    <Test()> Public Sub SpriteBltHandsTheDrawOnToTheSprite()
        Dim Tex As Texture = NewTexture(8)
        Dim S As New SpriteBlt(NewDevice())
        S.Draw(Tex, New Rectangle(0, 0, 4, 4), 10, 20)
        Assert.That(S.Sprite.Texture, [Is].SameAs(Tex))
        Assert.That(New Vector2() {S.Sprite.Position, S.Sprite.Scaling, S.Sprite.RotationCenter}, [Is].EqualTo(New Vector2() {New Vector2(10, 20), New Vector2(1, 1), New Vector2(0, 0)}))
        Assert.That(S.Sprite.Color, [Is].EqualTo(Color.White.ToArgb))
        Dim Textures As New Collections.SimpleTextureCollection
        Textures.Add(NewTexture(2))
        Textures.Add(Tex)
        S.Draw(Textures, 1, New Rectangle(1, 1, 2, 2), New Vector2(3, 4), Color.Red)
        Assert.That(S.Sprite.Texture, [Is].SameAs(Tex))
        Assert.That(S.Sprite.Color, [Is].EqualTo(Color.Red.ToArgb))
        S.Draw(Tex, New Rectangle(0, 0, 4, 4), 1, 2, New Vector2(2, 2), 0.5F)
        Assert.That(S.Sprite.Rotation, [Is].EqualTo(0.5F))
        Assert.That(S.Sprite.Draws, [Is].EqualTo(3))
        Assert.Throws(Of ArgumentNullException)(Sub() Call New SpriteBlt(Nothing).Draw(Tex, Rectangle.Empty, 0, 0))
    End Sub

    <Test()> Public Sub SpriteTransformsPickTheMatrixOrThePartsAndTheTextureOrItsIndex()
        Dim Own As Texture = NewTexture(2), Listed As Texture = NewTexture(4)
        Dim Textures As New Collections.SimpleTextureCollection
        Textures.Add(Listed)
        Dim S As New SpriteBlt(NewDevice())
        Dim T As New SpriteTransformTextured(True, True) With {.Texture = Own, .TextureIndex = 0, .TransformMatrix = Matrix.Scaling(New Vector3(2, 2, 1)), .Translation = New Vector2(5, 6), .Rotation = 90}
        S.Draw(T, Textures)
        Assert.That(S.Sprite.Texture, [Is].SameAs(Listed))
        Assert.That(S.Sprite.Transform.M11, [Is].EqualTo(2.0F))
        T.UseTransformMatrix = False
        T.UseTextureIndex = False
        S.Draw(T, Textures)
        Assert.That(S.Sprite.Texture, [Is].SameAs(Own))
        Assert.That(S.Sprite.Position, [Is].EqualTo(New Vector2(5, 6)))
        ' Rotation is given in degrees and reaches the sprite in radians.
        Assert.That(S.Sprite.Rotation, [Is].EqualTo(CSng(Math.PI / 2)).Within(0.0001F))
        Dim Plain As New SpriteTransform(True) With {.TransformMatrix = Matrix.Translation(New Vector3(7, 0, 0))}
        S.Draw(Plain, Textures, 0, New Rectangle(0, 0, 1, 1))
        Assert.That(S.Sprite.Transform.M41, [Is].EqualTo(7.0F))
        Assert.That(S.Sprite.Draws, [Is].EqualTo(3))
    End Sub

    <Test()> Public Sub BitmapFontsHoldTheirGlyphs()
        Dim F As New D3DGraphicFont
        F(65) = New Rectangle(8, 0, 8, 8)
        Assert.That(F(65).X, [Is].EqualTo(8))
        Assert.Throws(Of IndexOutOfRangeException)(Sub() F(256) = Rectangle.Empty)
        Dim Ref As Interfaces.ITextureReference = F
        Assert.That(Ref.UseTextureIndex, [Is].True)
        Dim A As New D3DGraphicFontAnimated
        A(66).Add(New DX9Tools.Animation.AnimatedStripItem(100, New Rectangle(0, 0, 4, 4)))
        Assert.That(A(66).Count, [Is].EqualTo(1))
        Assert.That(A(67).Count, [Is].EqualTo(0))
        Dim Fonts As New D3DGraphicFontCollection
        Dim G As New D3DGraphicFont
        Fonts.Add(F) : Fonts.Add(New D3DGraphicFont) : Fonts.Add(G)
        Fonts.Swap(F, G)
        Assert.That(Fonts(0), [Is].SameAs(G))
        Assert.That(Fonts(2), [Is].SameAs(F))
    End Sub

End Class
