' Declares the transform data for drawing a sprite: a tint colour, rotation and its centre,
' scaling and translation. It also declares a Matrix with a UseTransformMatrix flag next to the
' separate components.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX

#End Region

Namespace Sprites

Public Interface ISpriteTransform

#Region "Properties"

    Property Color() As Drawing.Color
    Property Rotation() As Single
    Property RotationCenter() As Microsoft.DirectX.Vector2

    Property Scaling() As Vector2

    Property TransformMatrix() As Matrix
    Property Translation() As Microsoft.DirectX.Vector2
    Property UseTransformMatrix() As Boolean

#End Region

End Interface

End Namespace
