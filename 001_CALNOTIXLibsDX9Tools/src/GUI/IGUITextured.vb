#Region "Option Statements"

Option Explicit On 
Option Strict On
Option Compare Binary

#End Region

Namespace GUI

''' <summary>
''' GUI control that holds its textures itself, one per stage.
''' </summary>
Public Interface IGUITextured
    Inherits CALNOTIX.Libs.DX9Tools.GUI.IGUI

End Interface

End Namespace
