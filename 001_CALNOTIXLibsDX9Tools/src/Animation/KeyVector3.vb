' Implements the single-vector key as a holder of a Long time and one Vector3. The constructors
' chain to the parameterless one and assign what they receive.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports Microsoft.DirectX
Imports CALNOTIX.Libs.DX9Tools.Animation

#End Region

Namespace Animation

Public Class KeyVector3
    Implements IKeyVector3

#Region "Locals"

    Private mlngTime As Long
    ''' <summary>
    ''' Vector3 is a structure, so an unset value is the zero vector and the getter returns a copy.
    ''' </summary>
    Private mobjVector As Vector3

#End Region

#Region "Properties"

    Public Overridable Property Value() As Vector3 Implements IKeyVector3.Value
        Get
            Return mobjVector
        End Get
        Set(ByVal Value As Vector3)
            mobjVector = Value
        End Set
    End Property

    Public Overridable Property Time() As Long Implements IKeyVector3.Time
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

    Public Sub New(ByVal Time As Long)
        Me.New()
        mlngTime = Time
    End Sub

    ''' <summary>
    ''' Only the argument type separates this from the Long overload, so New(5) sets the time and
    ''' leaves the vector at zero.
    ''' </summary>
    Public Sub New(ByVal V As Vector3)
        Me.New()
        mobjVector = V
    End Sub

    Public Sub New(ByVal Time As Long, ByVal V As Vector3)
        Me.New()
        mlngTime = Time
        mobjVector = V
    End Sub

#End Region

End Class

End Namespace
