' Extends the timed key with a colour stored as an Integer value.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

Namespace Animation

Public Interface IKeyColor
    Inherits IKey

#Region "Properties"

    Property Color() As Integer

#End Region

End Interface

End Namespace
