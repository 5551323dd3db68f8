' Declares what each GUI element exposes: a position and size as Singles, a parent element, a
' child count, four pre-transformed textured vertices, and a Render call on a Direct3D device.
#Region "Option Statements"

Option Explicit On 
Option Strict On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX.Direct3D

#End Region

Namespace GUI

Public Interface IGUI

#Region "Properties"

    Property Width() As Single
    Property Parent() As IGUI
    Property Left() As Single
    Property Top() As Single
    ReadOnly Property Vertexes(ByVal Index As VertexIndex) As CustomVertex.TransformedColoredTextured
    Property Height() As Single
    Readonly Property ChildCount As Integer

#End Region

#Region "Methods"

    ''' <summary>
    ''' RenderChildren is True when the caller omits it.
    ''' </summary>
    Sub Render(ByVal Device As Device, Optional ByVal RenderChildren As Boolean = True)

#End Region

End Interface

''' <summary>
''' The values of TopRight and BottomLeft are swapped, so in index order the corners run top-left,
''' bottom-left, top-right, bottom-right.
''' </summary>
Public Enum VertexIndex
    TopLeft = 0
    TopRight = 2
    BottomLeft = 1
    BottomRight = 3
End Enum

End Namespace
