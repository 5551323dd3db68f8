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

''' <summary>
''' Keyframe that pairs a time with a whole Matrix.
''' </summary>
Public Class KeyMatrix
    Implements IKeyMatrix


#Region "Locals"

    ''' <summary>
    ''' Stays 0 unless a constructor or the Time setter assigns it; nothing here checks its range or
    ''' its order against other keys.
    ''' </summary>
    Private mlngTime As Long
    Private mobjMatrix As Matrix

#End Region

#Region "Properties"

    ''' <summary>
    ''' Overridable, yet the constructors write the fields directly, so an override is bypassed
    ''' during construction.
    ''' </summary>
    Public Overridable Property Time() As Long Implements IKeyMatrix.Time
        Get
            Return mlngTime
        End Get
        Set(ByVal Value As Long)
            mlngTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Matrix is a structure, so the getter returns a copy; editing an element of that copy leaves
    ''' this key unchanged until the value is assigned back here.
    ''' </summary>
    Public Overridable Property Matrix() As Matrix Implements IKeyMatrix.Matrix
        Get
            Return mobjMatrix
        End Get
        Set(ByVal Value As Matrix)
            mobjMatrix = Value
        End Set
    End Property

#End Region

#Region "Cons"

    ''' <summary>
    ''' Left unset, the matrix is the structure's default of all zeros, not Matrix.Identity.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Each overload runs the parameterless constructor first; a field it does not set keeps its
    ''' default, time 0 or the all-zero matrix.
    ''' </summary>
    Public Sub New(ByVal Time As Long)
        Me.New()
        mlngTime = Time
    End Sub

    Public Sub New(ByVal M As Matrix)
        Me.New()
        mobjMatrix = M
    End Sub

    Public Sub New(ByVal Time As Long, ByVal M As Matrix)
        Me.New()
        mlngTime = Time
        mobjMatrix = M
    End Sub

#End Region

End Class

End Namespace
