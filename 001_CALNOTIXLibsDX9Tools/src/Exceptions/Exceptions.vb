' Defines the exceptions the library throws, all derived through DX9ToolsBaseError from
' DirectXException, so a caller can catch any of them by either base. Each type repeats the base
' constructors and can carry a DX9TErrorCode. DX9Graphics throws several of them during device
' setup and when its present parameters are replaced.
Namespace Exceptions

#Region " Base Error Classes "
Public Class DX9ToolsBaseError : Inherits Microsoft.DirectX.DirectXException
    ''' <summary>
    ''' Stays at the enum's default value unless the constructor taking an ErrorCode or the property
    ''' setter assigns it.
    ''' </summary>
    Protected menuErrorCode As DX9TErrorCode
    ''' <summary>
    ''' Kept apart from the exception's Message; no constructor fills it, only the DX9ErrorMsg
    ''' setter does.
    ''' </summary>
    Protected mstrErrorMsg As String

    Public Property DX9ErrorCode() As DX9TErrorCode
        Get
            Return menuErrorCode
        End Get
        Set(ByVal Value As DX9TErrorCode)
            menuErrorCode = Value
        End Set
    End Property

    Public Property DX9ErrorMsg() As String
        Get
            Return mstrErrorMsg
        End Get
        Set(ByVal Value As String)
            mstrErrorMsg = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception)
        MyBase.New(Msg, Inner)
    End Sub

    ''' <summary>
    ''' Base construction takes the message and inner exception; the code is stored afterwards on
    ''' the new instance.
    ''' </summary>
    Public Sub New(ByVal Msg As String, ByVal Inner As Exception, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg, Inner)
        menuErrorCode = ErrorCode
    End Sub
End Class


#End Region

#Region " DX9Tools Exceptions "
#Region " Direct3D Exceptions "

''' <summary>
''' Has the same constructors as the base and no added members; only the type tells handlers which
''' failure occurred.
''' </summary>
Public Class DX9ToolsDDDeviceIsNothing : Inherits DX9Tools.Exceptions.DX9ToolsBaseError
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception)
        MyBase.New(Msg, Inner)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg, Inner)
        menuErrorCode = ErrorCode
    End Sub
End Class

Public Class DX9ToolsD3DDeviceIsNothing : Inherits DX9Tools.Exceptions.DX9ToolsBaseError
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception)
        MyBase.New(Msg, Inner)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg, Inner)
        menuErrorCode = ErrorCode
    End Sub
End Class

''' <summary>
''' Thrown by the DX9Graphics PresentParameters setter while a device exists.
''' </summary>
Public Class DX9ToolsCanNotSetPresentParameters : Inherits DX9Tools.Exceptions.DX9ToolsBaseError
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception)
        MyBase.New(Msg, Inner)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg, Inner)
        menuErrorCode = ErrorCode
    End Sub
End Class

''' <summary>
''' Adds a message-and-code constructor without an inner exception; DX9Graphics uses it with
''' DX9TErrorCode.ModeNotAvailible when the mode check fails.
''' </summary>
Public Class DX9ToolsModeNotAvailible : Inherits DX9Tools.Exceptions.DX9ToolsBaseError
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception)
        MyBase.New(Msg, Inner)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg, Inner)
        menuErrorCode = ErrorCode
    End Sub

    Public Sub New(ByVal Msg As String, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg)
        menuErrorCode = ErrorCode
    End Sub
End Class

''' <summary>
''' Thrown by DX9Graphics.OneTimeInit when neither hardware nor software passes CheckDeviceType, or
''' when no device is obtained.
''' </summary>
Public Class DX9ToolsCouldNotCreateDevice : Inherits DX9Tools.Exceptions.DX9ToolsBaseError
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Msg As String)
        MyBase.New(Msg)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception)
        MyBase.New(Msg, Inner)
    End Sub

    Public Sub New(ByVal Msg As String, ByVal Inner As Exception, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg, Inner)
        menuErrorCode = ErrorCode
    End Sub

    ''' <summary>
    ''' Sets a code without an inner exception, matching the message-and-code form of
    ''' DX9ToolsModeNotAvailible.
    ''' </summary>
    Public Sub New(ByVal Msg As String, ByVal ErrorCode As DX9TErrorCode)
        MyBase.New(Msg)
        menuErrorCode = ErrorCode
    End Sub
End Class
#End Region
#End Region
End Namespace
