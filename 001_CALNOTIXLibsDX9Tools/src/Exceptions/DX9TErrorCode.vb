' Declares the library's error codes, where 0 means OK.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

Namespace Exceptions

Public Enum DX9TErrorCode
    OK = 0
    ModeNotAvailible = 1
End Enum

End Namespace
