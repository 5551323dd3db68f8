' Extends the timed key with three Vector3 values for rotation, position and scale, each read and
' written on its own.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX

#End Region

Namespace Animation

Public Interface IKeyPRS3
    Inherits IKey

#Region "Properties"

    Property Rotation() As Vector3
    Property Position() As Vector3
    Property Scale() As Vector3

#End Region

End Interface

End Namespace
