#Region "Option Statements"

Option Explicit On 
Option Strict On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX.Direct3D

#End Region

Namespace GUI

''' <summary>
''' Callback delegate on how to load GUI control textures.
''' </summary>
''' <param name="Index">The Index requested.</param>
''' <returns>Texture requested or nothing.</returns>
Public Delegate Function RequestTexture(ByVal Index As Integer) As Texture

''' <summary>
''' GUI control that gets its textures by index through RequestTextureCallback. That callback may
''' return Nothing.
''' </summary>
Public Interface IGUIIndexed
    Inherits CALNOTIX.Libs.DX9Tools.GUI.IGUI

#Region "Properties"

    Property RequestTextureCallback() As RequestTexture

#End Region

End Interface

End Namespace
