Option Explicit On 
Option Strict On
Option Compare Binary

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing

Namespace Sprites

    ''' <summary>
    ''' SpriteTransform plus a texture source. Texture and TextureIndex are both kept, and
    ''' UseTextureIndex says which one applies. Neither setter clears the other.
    ''' </summary>
    Public Class SpriteTransformTextured
        Inherits SpriteTransform
        Implements ISpriteTransformTextured

#Region "Private Variables"
        ' Source rectangle for the texture.
        Protected mobjSourceRectangle As Rectangle

        ' Texture index.
        Protected mintTextureIndex As Integer

        ' Texture object.
        Protected mobjTexture As Direct3D.Texture

        ' Use texture index or actual texture?  Defaults to false.
        Protected mblnUseTextureIndex As Boolean = False
#End Region

#Region "Construction"
        ''' <summary>
        ''' Default constructor.
        ''' </summary>
        ''' <remarks>Don't use the transform matrix.</remarks>
        Public Sub New()
            ' Call base constructor.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="UseTexIndex">Boolean, if true then use... you know the rest.</param>
        ''' <remarks>Used to set the UseTextureIndex property.</remarks>
        Public Sub New(ByVal UseTexIndex As Boolean)
            ' Call base constructor.
            MyBase.New()

            ' Set texture index usage.
            Me.UseTextureIndex = UseTexIndex
        End Sub

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="UseTexIndex">Boolean, if true then use a texture index rather than the actual texture for the graphic.</param>
        ''' <param name="UseTransformMatrix">Boolean, if true then use the transformation matrix rather than individual specs.</param>
        Public Sub New(ByVal UseTexIndex As Boolean, ByVal UseTransformMatrix As Boolean)
            ' Call base constructor.
            MyBase.New(UseTransformMatrix)

            ' Set texture index usage.
            Me.UseTextureIndex = UseTexIndex
            ' MyBase.New(UseTransformMatrix) has already stored this value, so this assigns the
            ' same value again.
            Me.UseTransformMatrix = UseTransformMatrix
        End Sub
#End Region

#Region " Properties "
        ''' <summary>
        ''' Texture source rectangle.
        ''' </summary>
        ''' <value>Rectangle</value>
        ''' <returns>Rectangle</returns>
        ''' <remarks>The part of the graphic to be drawn.</remarks>
        Public Property SourceRectangle() As Rectangle Implements ISpriteTransformTextured.SourceRectangle
            Get
                Return mobjSourceRectangle
            End Get
            Set(ByVal Value As Rectangle)
                ' Stored as given, with no bounds check against the texture size. It starts as an
                ' empty rectangle at (0,0).
                mobjSourceRectangle = Value
            End Set
        End Property

        ''' <summary>
        ''' Texture.
        ''' </summary>
        ''' <value>Direct3D.Texture</value>
        ''' <returns>Direct3D.Texture</returns>
        Public Property Texture() As Direct3D.Texture Implements ISpriteTransformTextured.Texture
            Get
                Return mobjTexture
            End Get
            Set(ByVal Value As Direct3D.Texture)
                ' Only the reference is kept. This class never disposes the texture, so one
                ' texture can be shared between transforms.
                mobjTexture = Value
            End Set
        End Property

        ''' <summary>
        ''' Texture index.
        ''' </summary>
        ''' <value>Integer</value>
        ''' <returns>Integer</returns>
        ''' <remarks>This is used to look up the texture if UseTextureIndex is true.</remarks>
        Public Property TextureIndex() As Integer Implements ISpriteTransformTextured.TextureIndex
            Get
                Return mintTextureIndex
            End Get
            Set(ByVal Value As Integer)
                ' No range check here. The value starts at 0 and means something only against the
                ' collection it is looked up in.
                mintTextureIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Use Texture index?
        ''' </summary>
        ''' <value>Boolean</value>
        ''' <returns>Boolean</returns>
        ''' <remarks>If true, then use the texture index to look up the texture in the sprites collection.</remarks>
        Public Property UseTextureIndex() As Boolean Implements ISpriteTransformTextured.UseTextureIndex
            Get
                Return mblnUseTextureIndex
            End Get
            Set(ByVal Value As Boolean)
                ' Switching modes keeps the other field's value, so switching back restores the
                ' earlier source.
                mblnUseTextureIndex = Value
            End Set
        End Property
#End Region
    End Class
End Namespace
