' Declares a Texture, an Integer texture index and a Boolean named UseTextureIndex, all readable
' and writable by implementers.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX.Direct3D

#End Region

Namespace Interfaces

Public Interface ITextureReference

#Region "Properties"

    Property Texture() As Texture
    Property UseTextureIndex() As Boolean
    Property TextureIndex() As Integer

#End Region

End Interface

End Namespace
