Option Explicit On 
Option Strict On
Option Compare Binary

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing

Namespace Sprites

    ''' <summary>
    ''' Holder for sprite drawing settings, with no validation on any value. It works in one of two
    ''' modes: the individual values, or TransformMatrix when UseTransformMatrix is true.
    ''' </summary>
    Public Class SpriteTransform
        Implements ISpriteTransform

#Region "Private Variables"
        ' Scaling by X and Y.
        Protected mobjScaling As Vector2

        ' Point to rotate around.
        Protected mobjRotationCenter As Vector2

        ' Rotation amount in degrees (not radians like all the other angles).
        Protected msngRotation As Single

        ' Translation amount.
        Protected mobjTranslation As Vector2

        ' Color to draw over the sprite with.
        Protected mobjColor As Color

        ' Transformation matrix that can be used instead of individual values.
        Protected mobjTransformMatrix As Matrix

        ' Use transformation matrix rather than individual settings?
        Protected mblnUseTransformMatrix As Boolean = False
#End Region

#Region "Construction"
        ''' <summary>
        ''' Default constructor.
        ''' </summary>
        Public Sub New()
            ' Call base constructor.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="UseMatrix">Boolean, if true then use the transformation matrix rather than individual specs.</param>
        Public Sub New(ByVal UseMatrix As Boolean)
            ' Call default constructor.
            Me.New()

            ' Set transform matrix usage.
            Me.UseTransformMatrix = UseMatrix
        End Sub
#End Region

#Region "Transformation Properties"
        ''' <summary>
        ''' Color to draw with.
        ''' </summary>
        ''' <value>System.Drawing.Color.</value>
        ''' <returns>System.Drawing.Color.</returns>
        ''' <remarks>NamedColor values can be used here.</remarks>
        Public Property Color() As Color Implements ISpriteTransform.Color
            Get
                Return mobjColor
            End Get
            Set(ByVal newValue As Color)
                ' Starts as Color.Empty, since no constructor sets it.
                mobjColor = newValue
            End Set
        End Property

        ''' <summary>
        ''' Rotation.
        ''' </summary>
        ''' <value>Single (degrees).</value>
        ''' <returns>Single (degrees).</returns>
        ''' <remarks>Degrees.</remarks>
        Public Property Rotation() As Single Implements ISpriteTransform.Rotation
            Get
                Return msngRotation
            End Get
            Set(ByVal newValue As Single)
                ' Degrees, unlike the radians used by Camera.FieldOfView; 90 is a quarter turn.
                ' There is no wrapping, so 450 is kept as 450.
                msngRotation = newValue
            End Set
        End Property

        ''' <summary>
        ''' Rotation Center.
        ''' </summary>
        ''' <value>Vector2.</value>
        ''' <returns>Vector2.</returns>
        ''' <remarks>Vector2.</remarks>
        Public Property RotationCenter() As Vector2 Implements ISpriteTransform.RotationCenter
            Get
                Return mobjRotationCenter
            End Get
            Set(ByVal newValue As Vector2)
                mobjRotationCenter = newValue
            End Set
        End Property

        ''' <summary>
        ''' Scaling.
        ''' </summary>
        ''' <value>Vector2.</value>
        ''' <returns>Vector2.</returns>
        ''' <remarks>Can be used to shrink or expand the sprite.</remarks>
        Public Property Scaling() As Vector2 Implements ISpriteTransform.Scaling
            Get
                Return mobjScaling
            End Get
            Set(ByVal newValue As Vector2)
                ' Starts at (0,0), not (1,1), since Vector2 is a structure and no constructor sets
                ' it.
                mobjScaling = newValue
            End Set
        End Property

        ''' <summary>
        ''' Transformation Matrix.
        ''' </summary>
        ''' <value>Matrix.</value>
        ''' <returns>Matrix.</returns>
        ''' <remarks>Can be used to set rotation, scaling and translation in one fell swoop.</remarks>
        Public Property TransformMatrix() As Matrix Implements ISpriteTransform.TransformMatrix
            Get
                Return mobjTransformMatrix
            End Get
            Set(ByVal newValue As Matrix)
                ' Matrix is a structure, so this starts with every element zero, not Identity.
                ' Assign a matrix before enabling UseTransformMatrix.
                mobjTransformMatrix = newValue
            End Set
        End Property

        ''' <summary>
        ''' Translation.
        ''' </summary>
        ''' <value>Vector2.</value>
        ''' <returns>Vector2.</returns>
        ''' <remarks>Unfortunately, the DX9 sprite object doesn't support depth in translation, so we can't either.</remarks>
        Public Property Translation() As Vector2 Implements ISpriteTransform.Translation
            Get
                Return mobjTranslation
            End Get
            Set(ByVal newValue As Vector2)
                ' Two components only; the value carries no depth.
                mobjTranslation = newValue
            End Set
        End Property

        ''' <summary>
        ''' Use Transform Matrix?
        ''' </summary>
        ''' <value>Boolean.</value>
        ''' <returns>Boolean.</returns>
        ''' <remarks>If true, don't use individual values (scaling, rotation, translation, color).</remarks>
        Public Property UseTransformMatrix() As Boolean Implements ISpriteTransform.UseTransformMatrix
            Get
                Return mblnUseTransformMatrix
            End Get
            Set(ByVal newValue As Boolean)
                ' Only switches the mode. Scaling, rotation, translation and color stay stored and
                ' are not folded into TransformMatrix.
                mblnUseTransformMatrix = newValue
            End Set
        End Property
#End Region
    End Class
End Namespace
