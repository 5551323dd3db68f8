' Declares the Long Time value that every animation key type inherits.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Interface"

Namespace Animation

Public Interface IKey

#Region "Properties"

    Property Time() As Long

#End Region

End Interface

End Namespace

#End Region
