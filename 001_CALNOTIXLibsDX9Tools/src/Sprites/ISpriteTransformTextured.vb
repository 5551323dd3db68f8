' Adds a source rectangle and a texture to the sprite transform. The texture is given as a Texture
' object or an Integer index, alongside a UseTextureIndex flag.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing

#End Region

Namespace Sprites

Public Interface ISpriteTransformTextured
    Inherits ISpriteTransform

#Region "Properties"

    Property SourceRectangle() As Rectangle
    Property TextureIndex() As Integer
    Property Texture() As Texture
    Property UseTextureIndex() As Boolean

#End Region

End Interface

End Namespace
