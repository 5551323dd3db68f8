' Extends the timed key with a single Vector3 value that can be read and written.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX

#End Region

Namespace Animation

Public Interface IKeyVector3
    Inherits IKey

#Region "Properties"

    Property Value() As Vector3

#End Region

End Interface

End Namespace
