' Stores the values of one sprite animation key: scale, translation, rotation centre, rotation,
' source rectangle, colour and a time value. Each value lives in its own private field behind a
' plain get/set property, with no validation and no derived state. An instance is filled either
' property by property after the default constructor, or all at once through the full constructor.
Imports System.Drawing
Imports Microsoft.DirectX

Namespace Animation
Public Class KeySprite
    Implements IKeySprite
    ''' <summary>
    ''' Vector2, Rectangle and Color are structures, so each getter hands out a copy; changing one
    ''' component means assigning a whole new value to the property.
    ''' </summary>
    Private mobjScale As Vector2
    Private mobjTranslation As Vector2
    Private mobjRotationCenter As Vector2
    Private msngRotation As Single
    Private mobjSourceRectangle As Rectangle
    Private mobjColor As Color
    Private mlngTime As Long


    Public Property Color() As System.Drawing.Color Implements IKeySprite.Color
        Get
            Return Me.mobjColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.mobjColor = Value
        End Set
    End Property

    Public Property Rotation() As Single Implements IKeySprite.Rotation
        Get
            Return Me.msngRotation
        End Get
        Set(ByVal Value As Single)
            Me.msngRotation = Value
        End Set
    End Property

    Public Property RotationCenter() As Vector2 Implements IKeySprite.RotationCenter
        Get
            Return Me.mobjRotationCenter
        End Get
        Set(ByVal Value As Vector2)
            Me.mobjRotationCenter = Value
        End Set
    End Property

    Public Property Scale() As Vector2 Implements IKeySprite.Scale
        Get
            Return Me.mobjScale
        End Get
        Set(ByVal Value As Vector2)
            Me.mobjScale = Value
        End Set
    End Property

    Public Property SourceRectangle() As System.Drawing.Rectangle Implements IKeySprite.SourceRectangle
        Get
            Return Me.mobjSourceRectangle
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            Me.mobjSourceRectangle = Value
        End Set
    End Property

    ''' <summary>
    ''' Implements IKey.Time although the class names only IKeySprite, so IKeySprite must itself
    ''' extend IKey; that lets a KeySprite be stored wherever an IKey is taken, such as a Track.
    ''' </summary>
    Public Property Time() As Long Implements IKey.Time
        Get
            Return Me.mlngTime
        End Get
        Set(ByVal Value As Long)
            Me.mlngTime = Value
        End Set
    End Property

    Public Property Translation() As Vector2 Implements IKeySprite.Translation
        Get
            Return Me.mobjTranslation
        End Get
        Set(ByVal Value As Vector2)
            Me.mobjTranslation = Value
        End Set
    End Property


    ''' <summary>
    ''' Leaves every field at its default: zero vectors, zero rotation, an empty rectangle, an empty
    ''' colour and time 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Scale As Vector2, ByVal Translation As Vector2, ByVal RotationCenter As Vector2, ByVal Rotation As Single, ByVal SourceRectangle As Rectangle, ByVal Color As System.Drawing.Color, ByVal Time As Long)
        ' Chains to the default constructor first, then writes straight into the fields rather
        ' than going through the properties.
        Me.New()
        Me.mobjScale = Scale
        Me.mobjTranslation = Translation
        Me.mobjRotationCenter = RotationCenter
        Me.msngRotation = Rotation
        Me.mobjSourceRectangle = SourceRectangle
        Me.mobjColor = Color
        Me.mlngTime = Time
    End Sub
End Class

End Namespace
