' Extends the timed key with a Direct3D Matrix, so a key can carry a whole transform.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX

#End Region

Namespace Animation

Public Interface IKeyMatrix
    Inherits IKey

#Region "Properties"

    Property Matrix() As Matrix

#End Region

End Interface

End Namespace
