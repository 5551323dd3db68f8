' Gives callers many short Draw overloads that each forward to a single call on one wrapped
' Direct3D Sprite, filling in whatever the caller leaves out with unit scale (1,1), rotation
' center (0,0), zero rotation and white color. Position, scale and rotation center can be passed
' as separate Singles or as Vector2 values, color as a System.Drawing.Color or a packed ARGB
' Integer, and the texture either directly or by index into a SimpleTextureCollection. The last
' three overloads take all transform data from an ISpriteTransform or ISpriteTransformTextured
' object and choose between the sprite's matrix-based DrawTransform and its component-based Draw.
' The Sprite is built from the Device given to the constructor and exposed through the Sprite
' property, where callers must call Begin before drawing and End afterwards, since this class
' calls neither.
Option Strict On

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports CALNOTIX.Libs.DX9Tools.Collections

Namespace Sprites

    ''' <summary>
    ''' Holds one Sprite in mobjSprite, and every Draw overload below ends in exactly one call to
    ''' mobjSprite.Draw or mobjSprite.DrawTransform. The overloads differ only in which arguments
    ''' they take from the caller and which they fill with fixed defaults, so adding an overload
    ''' means picking a parameter list that does not clash with an existing one.
    ''' </summary>
    Public Class SpriteBlt
        ' This class wraps a DX9 sprite, allowing a larger choice of Draw functions
        ' with easier syntax.

        '------------------------------------------------------------
        ' Just call these Draw functions to render Sprites!
        '   That should do in like 99% of all cases ;-)
        '------------------------------------------------------------
#Region "Draw functions"
        ''' <summary>
        ''' Simplest form: unit scale, rotation center at the origin, no rotation and white, so the
        ''' texels are drawn with their own colors. For example, Draw(tex, New Rectangle(0, 0, 32,
        ''' 32), 100, 50) draws the top-left 32x32 region of tex unscaled, with its corner placed at
        ''' (100, 50).
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                               ByVal SourceRectangle As Rectangle, _
                               ByVal TranslationX As Single, ByVal TranslationY As Single)
            ' DegreeToRadian(0) evaluates to 0, so this is a plain unrotated draw, and it matches
            ' the angle the other default overloads pass.
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), _
                    Microsoft.DirectX.Direct3D.Geometry.DegreeToRadian(0), _
                    New Vector2(TranslationX, TranslationY), _
                    Color.White)
        End Sub

        ''' <summary>
        ''' The Color parameter shadows the System.Drawing.Color type inside this body, so Color
        ''' here means the caller's tint. The sprite multiplies it with the texture, so Color.White
        ''' leaves the image unchanged and a lower alpha fades it.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                               ByVal SourceRectangle As Rectangle, _
                               ByVal TranslationX As Single, ByVal TranslationY As Single, _
                               ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), _
                    Microsoft.DirectX.Direct3D.Geometry.DegreeToRadian(0), _
                    New Vector2(TranslationX, TranslationY), _
                    Color)
        End Sub
        ''' <summary>
        ''' Same draw, but the tint is a packed 32-bit ARGB Integer passed to the sprite's Integer
        ''' color overload. For example, &amp;H80FFFFFF is white at about half alpha, which draws
        ''' the texture semi-transparent without a Color conversion.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                               ByVal SourceRectangle As Rectangle, _
                               ByVal TranslationX As Single, ByVal TranslationY As Single, _
                               ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), _
                    Microsoft.DirectX.Direct3D.Geometry.DegreeToRadian(0), _
                    New Vector2(TranslationX, TranslationY), _
                    Color)
        End Sub

        ''' <summary>
        ''' Adds rotation around RotationCenter at unit scale and white. The Rotation value goes to
        ''' the sprite unchanged, with no DegreeToRadian call, whereas the ISpriteTransform
        ''' overloads convert their Rotation from degrees. Callers of this family must therefore
        ''' pass the angle in the unit the sprite itself expects.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    New Vector2(TranslationX, TranslationY), _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Rotation overload with a Color tint. The tint is applied after the geometric transform,
        ''' so it does not affect placement.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    New Vector2(TranslationX, TranslationY), _
                    Color)
        End Sub

        ''' <summary>
        ''' Rotation overload with a packed ARGB Integer tint, for callers that keep colors as
        ''' Integers.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    New Vector2(TranslationX, TranslationY), _
                    Color)
        End Sub

        ''' <summary>
        ''' Non-uniform scale with no rotation. For example, Scale (2, 0.5) turns a 64x32 source
        ''' rectangle into a 128x16 image. Because the rotation center stays at (0,0), nothing
        ''' pivots, and Translation alone sets where the image lands.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                         ByVal SourceRectangle As Rectangle, _
                         ByVal TranslationX As Single, ByVal TranslationY As Single, _
                         ByVal Scale As Vector2)
            mobjSprite.Draw(Texture, SourceRectangle, _
                        Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                        New Vector2(TranslationX, TranslationY), _
                        Color.White)
        End Sub

        ''' <summary>
        ''' Scaled draw with a Color tint; the scale and tint are independent of each other.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal Scale As Vector2, _
                                  ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                        Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                        New Vector2(TranslationX, TranslationY), _
                        Color)
        End Sub

        ''' <summary>
        ''' Scaled draw with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal Scale As Vector2, _
                                  ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                        Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                        New Vector2(TranslationX, TranslationY), _
                        Color)
        End Sub

        ''' <summary>
        ''' Same as the Vector2 rotation-center overload, but the center is given as two Singles and
        ''' packed into a new Vector2 on each call. Rotation is again passed through without
        ''' conversion.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                               ByVal SourceRectangle As Rectangle, _
                               ByVal TranslationX As Single, ByVal TranslationY As Single, _
                               ByVal RotationCenterX As Single, ByVal RotationCenterY As Single, _
                               ByVal Rotation As Single)
            mobjSprite.Draw(Texture, SourceRectangle, _
                   New Vector2(1, 1), New Vector2(RotationCenterX, RotationCenterY), Rotation, _
                   New Vector2(TranslationX, TranslationY), _
                   Color.White)
        End Sub

        ''' <summary>
        ''' Rotation from separate center coordinates with a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                        ByVal SourceRectangle As Rectangle, _
                        ByVal TranslationX As Single, ByVal TranslationY As Single, _
                        ByVal RotationCenterX As Single, ByVal RotationCenterY As Single, _
                        ByVal Rotation As Single, _
                        ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                   New Vector2(1, 1), New Vector2(RotationCenterX, RotationCenterY), Rotation, _
                   New Vector2(TranslationX, TranslationY), _
                   Color)
        End Sub

        ''' <summary>
        ''' Rotation from separate center coordinates with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                        ByVal SourceRectangle As Rectangle, _
                        ByVal TranslationX As Single, ByVal TranslationY As Single, _
                        ByVal RotationCenterX As Single, ByVal RotationCenterY As Single, _
                        ByVal Rotation As Single, _
                        ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                   New Vector2(1, 1), New Vector2(RotationCenterX, RotationCenterY), Rotation, _
                   New Vector2(TranslationX, TranslationY), _
                   Color)
        End Sub

        ''' <summary>
        ''' Scale given as two Singles. ScaleX = ScaleY = 1 gives exactly the same call as the
        ''' simplest overload. A zero in either factor collapses the image to nothing along that
        ''' axis.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                             ByVal SourceRectangle As Rectangle, _
                             ByVal TranslationX As Single, ByVal TranslationY As Single, _
                             ByVal ScaleX As Single, ByVal ScaleY As Single)

            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(ScaleX, ScaleY), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    New Vector2(TranslationX, TranslationY), _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Per-axis scale with a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal ScaleX As Single, ByVal ScaleY As Single, _
                                  ByVal Color As Color)

            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(ScaleX, ScaleY), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    New Vector2(TranslationX, TranslationY), _
                    Color)
        End Sub

        ''' <summary>
        ''' Per-axis scale with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal TranslationX As Single, ByVal TranslationY As Single, _
                                  ByVal ScaleX As Single, ByVal ScaleY As Single, _
                                  ByVal Color As Integer)

            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(ScaleX, ScaleY), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    New Vector2(TranslationX, TranslationY), _
                    Color)
        End Sub


        ''' <summary>
        ''' Start of the family that takes the position as a ready-made Vector2. It uses the same
        ''' defaults as the (X, Y) overloads above, so Draw(tex, r, New Vector2(100, 50)) and
        ''' Draw(tex, r, 100, 50) produce identical calls.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Vector2 position with a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                               ByVal SourceRectangle As Rectangle, _
                               ByVal Translation As Vector2, _
                               ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Vector2 position with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                       ByVal SourceRectangle As Rectangle, _
                       ByVal Translation As Vector2, _
                       ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Vector2 position plus rotation around a Vector2 center. Rotation is passed unconverted,
        ''' as in the other explicit-rotation overloads.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                        ByVal SourceRectangle As Rectangle, _
                        ByVal Translation As Vector2, _
                        ByVal RotationCenter As Vector2, ByVal Rotation As Single)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    Translation, _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Vector2 position and rotation with a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                        ByVal SourceRectangle As Rectangle, _
                        ByVal Translation As Vector2, _
                        ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                        ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Vector2 position and rotation with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                        ByVal SourceRectangle As Rectangle, _
                        ByVal Translation As Vector2, _
                        ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                        ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Vector2 position and Vector2 scale, with no rotation and a white tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                         ByVal Scale As Vector2)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Vector2 position and scale with a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                          ByVal SourceRectangle As Rectangle, _
                          ByVal Translation As Vector2, _
                          ByVal Scale As Vector2, _
                          ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Vector2 position and scale with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                          ByVal SourceRectangle As Rectangle, _
                          ByVal Translation As Vector2, _
                          ByVal Scale As Vector2, _
                          ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub
        ''' <summary>
        ''' Fullest direct form: every geometric argument comes from the caller and only the tint is
        ''' defaulted to white, so this is the overload to use when scale and rotation are both
        ''' needed.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                       ByVal SourceRectangle As Rectangle, _
                       ByVal Translation As Vector2, _
                       ByVal Scale As Vector2, _
                       ByVal RotationCenter As Vector2, ByVal Rotation As Single)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    Scale, RotationCenter, Rotation, _
                    Translation, _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Full transform with a Color tint; this overload passes every Sprite.Draw argument
        ''' straight through.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Color)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    Scale, RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Full transform with an Integer ARGB tint; no value is defaulted here either.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Integer)
            mobjSprite.Draw(Texture, SourceRectangle, _
                    Scale, RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Start of the collection family. The texture is looked up through the
        ''' SimpleTextureCollection default property with Index on each call, so the collection can
        ''' change between frames without the caller keeping Texture references. Otherwise the
        ''' defaults match the Vector2-position overloads.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                       ByVal Index As Integer, _
                       ByVal SourceRectangle As Rectangle, _
                       ByVal Translation As Vector2)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Collection lookup with a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Color As Color)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Collection lookup with an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                        ByVal Index As Integer, _
                        ByVal SourceRectangle As Rectangle, _
                        ByVal Translation As Vector2, _
                        ByVal Color As Integer)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    New Vector2(1, 1), New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Collection lookup with rotation around a Vector2 center, with Rotation passed
        ''' unconverted.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    Translation, _
                    Color.White)
        End Sub

        ''' <summary>
        ''' Collection lookup with rotation and a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Color)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Collection lookup with rotation and an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal RotationCenter As Vector2, _
                                  ByVal Rotation As Single, _
                                  ByVal Color As Integer)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    New Vector2(1, 1), RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Collection lookup with a Vector2 scale and no rotation.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color.White)
        End Sub


        ''' <summary>
        ''' Collection lookup with scale and a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2, _
                                  ByVal Color As Color)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub


        ''' <summary>
        ''' Collection lookup with scale and an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                          ByVal Index As Integer, _
                          ByVal SourceRectangle As Rectangle, _
                          ByVal Translation As Vector2, _
                          ByVal Scale As Vector2, _
                          ByVal Color As Integer)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    Scale, New Vector2(0, 0), Geometry.DegreeToRadian(0), _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Collection lookup with the full transform and a white tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    Scale, RotationCenter, Rotation, _
                    Translation, _
                    Color.White)
        End Sub


        ''' <summary>
        ''' Collection lookup with the full transform and a Color tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Color)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    Scale, RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Collection lookup with the full transform and an Integer ARGB tint.
        ''' </summary>
        Public Overloads Sub Draw(ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle, _
                                  ByVal Translation As Vector2, _
                                  ByVal Scale As Vector2, _
                                  ByVal RotationCenter As Vector2, ByVal Rotation As Single, _
                                  ByVal Color As Integer)
            mobjSprite.Draw(TextureCollection(Index), SourceRectangle, _
                    Scale, RotationCenter, Rotation, _
                    Translation, _
                    Color)
        End Sub

        ''' <summary>
        ''' Takes every transform value and the tint from an ISpriteTransform, so one object can
        ''' describe a sprite's placement across frames, while the caller still supplies the texture
        ''' and source rectangle.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Sprite As ISpriteTransform, _
                                  ByVal Texture As Texture, _
                                  ByVal SourceRectangle As Rectangle)
            ' UseTransformMatrix picks between two mutually exclusive paths. When it is True, the
            ' object's Scaling, RotationCenter, Rotation and Translation are not read at all.
            If (Sprite.UseTransformMatrix) Then
                ' Matrix path: TransformMatrix alone decides placement, so any combination of
                ' scale, rotation and translation must already be baked into it.
                mobjSprite.DrawTransform(Texture, SourceRectangle, Sprite.TransformMatrix, Sprite.Color)
            Else
                ' Component path: here Rotation is treated as degrees and converted before the
                ' call. For example, a Rotation of 90 becomes about 1.5708, while the
                ' explicit-rotation overloads above pass their angle unchanged.
                mobjSprite.Draw(Texture, SourceRectangle, Sprite.Scaling, Sprite.RotationCenter, Geometry.DegreeToRadian(Sprite.Rotation), Sprite.Translation, Sprite.Color)
            End If

        End Sub

        ''' <summary>
        ''' Same as the previous overload, but the texture comes from TextureCollection at Index.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Sprite As ISpriteTransform, _
                                  ByVal TextureCollection As SimpleTextureCollection, _
                                  ByVal Index As Integer, _
                                  ByVal SourceRectangle As Rectangle)
            ' Same matrix-versus-components choice as the Texture version above.
            If (Sprite.UseTransformMatrix) Then
                mobjSprite.DrawTransform(TextureCollection(Index), SourceRectangle, Sprite.TransformMatrix, Sprite.Color)
            Else
                ' The collection is indexed in both branches, and Rotation is again converted from
                ' degrees.
                mobjSprite.Draw(TextureCollection(Index), SourceRectangle, Sprite.Scaling, Sprite.RotationCenter, Geometry.DegreeToRadian(Sprite.Rotation), Sprite.Translation, Sprite.Color)
            End If
        End Sub

        ''' <summary>
        ''' The object also chooses the texture and source rectangle, so the caller only supplies
        ''' the collection. The two flags give four cases: matrix or components, crossed with
        ''' collection index or the object's own Texture.
        ''' </summary>
        Public Overloads Sub Draw(ByVal Sprite As ISpriteTransformTextured, _
                                  ByVal TextureCollection As SimpleTextureCollection)

            ' The transform choice is tested first, then the texture source inside each branch;
            ' the two flags are independent.
            If (Sprite.UseTransformMatrix) Then
                ' When UseTextureIndex is True, Sprite.TextureIndex selects from the collection.
                ' Otherwise the collection argument is not read in this call.
                If (Sprite.UseTextureIndex) Then
                    mobjSprite.DrawTransform(TextureCollection(Sprite.TextureIndex), Sprite.SourceRectangle, Sprite.TransformMatrix, Sprite.Color)
                Else
                    ' Uses the Texture held by the object itself, with the matrix transform.
                    mobjSprite.DrawTransform(Sprite.Texture, Sprite.SourceRectangle, Sprite.TransformMatrix, Sprite.Color)
                End If
            Else
                ' Same texture-source choice as above, but on the component path, where Rotation
                ' is converted from degrees.
                If (Sprite.UseTextureIndex) Then
                    mobjSprite.Draw(TextureCollection(Sprite.TextureIndex), Sprite.SourceRectangle, Sprite.Scaling, Sprite.RotationCenter, Geometry.DegreeToRadian(Sprite.Rotation), Sprite.Translation, Sprite.Color)
                Else
                    ' Uses the object's own Texture with the component transform.
                    mobjSprite.Draw(Sprite.Texture, Sprite.SourceRectangle, Sprite.Scaling, Sprite.RotationCenter, Geometry.DegreeToRadian(Sprite.Rotation), Sprite.Translation, Sprite.Color)
                End If
            End If

        End Sub
#End Region


        '------------------------------------------------------------
        ' constructor: specify the rendering DEVICE to create the sprite
        '------------------------------------------------------------
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Builds the wrapped Sprite on the given device. The device is not stored in mobjDevice,
        ''' so the Device property stays Nothing unless it is set separately.
        ''' </summary>
        Public Sub New(ByVal Device As Device)
            ' Rejects Nothing before the Sprite is constructed, and names the parameter in the
            ' exception.
            If (Device Is Nothing) Then Throw New ArgumentNullException("Device")
            ' The Sprite belongs to this device from now on; giving the class another device later
            ' through the Device property does not rebuild it.
            mobjSprite = New Sprite(Device)
        End Sub

        ''' <summary>
        ''' Gives callers the underlying Sprite, which they need for Begin and End around the Draw
        ''' calls and for any sprite feature these overloads do not wrap.
        ''' </summary>
        Public ReadOnly Property Sprite() As Sprite
            Get
                Return mobjSprite
            End Get
        End Property
        '------------------------------------------------------------
        ' this is the main sprite object
        '------------------------------------------------------------
        Private mobjDevice As Device
        ''' <summary>
        ''' Set only by the Device constructor and read by every Draw overload.
        ''' </summary>
        Private mobjSprite As Sprite


        ''' <summary>
        ''' Plain storage for a device reference. It is independent of mobjSprite: setting it
        ''' neither creates nor replaces the sprite that the Draw overloads use.
        ''' </summary>
        Public Property Device() As Device
            Get
                Return mobjDevice
            End Get
            Set(ByVal Value As Device)
                mobjDevice = Value
            End Set
        End Property

    End Class
End Namespace
