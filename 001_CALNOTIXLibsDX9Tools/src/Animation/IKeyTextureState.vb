' Extends the timed key with a Direct3D TextureState value, so texture settings can be attached to
' a time.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports CALNOTIX.Libs.DX9Tools.Animation
Imports Microsoft.DirectX.Direct3D

#End Region

Namespace Animation

Public Interface IKeyTextureState
    Inherits IKey

#Region "Properties"

    Property State() As TextureState

#End Region

End Interface

End Namespace
