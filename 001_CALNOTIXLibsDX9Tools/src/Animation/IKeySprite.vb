' Extends the timed key with the values a sprite uses at one moment: translation, rotation centre,
' a Single rotation, a 2D scale, a source rectangle and a tint colour.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX

#End Region

Namespace Animation

Public Interface IKeySprite
    Inherits IKey

#Region "Properties"

    Property Translation() As Vector2
    Property RotationCenter() As Vector2
    Property Rotation() As Single
    Property Scale() As Vector2
    Property SourceRectangle() As System.Drawing.Rectangle
    Property Color() As System.Drawing.Color

#End Region

End Interface

End Namespace
