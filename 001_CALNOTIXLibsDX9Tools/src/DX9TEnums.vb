' Declares enumerations shared across the library.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

''' <summary>
''' Direction and SetVector use powers of two, so axes can be combined with Or; for example, X Or Z
''' gives 5.
''' </summary>
Public Enum Direction
    None = 0
    X = 1
    Y = 2
    Z = 4
End Enum 'direction

Public Enum Displacement
    X
    Y
End Enum

Public Enum MatrixFunction
    Add = 1
    Subtract = 2
    Multiply = 3
    Invert = 4
    MultiplyTranspose = 5
End Enum

Public Enum Orientation
    XY
    XZ
    ZY
End Enum 'Orientation

Public Enum SetVector
    X = 1
    Y = 2
    Z = 4
End Enum 'setVector

''' <summary>
''' Base, Bump and Environment share values with Texture0 to Texture2, so turning 1 back into a name
''' may give either Bump or Texture1.
''' </summary>
Public Enum TextureStage
    Base = 0
    Bump = 1
    Environment = 2
    Texture0 = 0
    Texture1 = 1
    Texture2 = 2
    Texture3 = 3
    Texture4 = 4
    Texture5 = 5
    Texture6 = 6
    Texture7 = 7
End Enum 'textureStage
