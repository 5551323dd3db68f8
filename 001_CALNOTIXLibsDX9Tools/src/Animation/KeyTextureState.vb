' Implements the texture-state key as a holder of a Long time and a TextureState. The constructors
' chain to the parameterless one before assigning what they receive, and the Overridable
' properties read and write the two fields directly.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports CALNOTIX.Libs.DX9Tools.Animation
Imports Microsoft.DirectX.Direct3D

#End Region

Namespace Animation
Public Class KeyTextureState
    Implements IKeyTextureState

#Region "Locals"

    Private mlngTime As Long
    Private mobjState As TextureState

#End Region

#Region "Properties"

    Public Overridable Property State() As TextureState Implements IKeyTextureState.State
        Get
            Return mobjState
        End Get
        Set(ByVal Value As TextureState)
            mobjState = Value
        End Set
    End Property

    Public Overridable Property Time() As Long Implements IKeyTextureState.Time
        Get
            Return mlngTime
        End Get
        Set(ByVal Value As Long)
            mlngTime = Value
        End Set
    End Property

#End Region

#Region "Cons"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets only the time; State keeps its default until the setter or another overload supplies
    ''' one.
    ''' </summary>
    Public Sub New(ByVal Time As Long)
        Me.New()
        mlngTime = Time
    End Sub

    ''' <summary>
    ''' The Long and TextureState overloads are told apart by argument type alone, so New(5) sets
    ''' the time, not the state.
    ''' </summary>
    Public Sub New(ByVal State As TextureState)
        Me.New()
        mobjState = State
    End Sub

    Public Sub New(ByVal Time As Long, ByVal State As TextureState)
        Me.New()
        Me.mobjState = State
        Me.mlngTime = Time
    End Sub

#End Region

End Class
End Namespace
