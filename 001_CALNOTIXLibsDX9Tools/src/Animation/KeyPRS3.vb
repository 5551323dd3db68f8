' Implements the position-rotation-scale key as a holder of a Long time and three Vector3 values,
' each behind an Overridable property. The constructors chain to the parameterless one and then
' assign whatever they are given. Nothing is validated or normalised.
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
Public Class KeyPRS3
    Implements IKeyPRS3

#Region "Locals"

    Private mlngTime As Long
    ''' <summary>
    ''' Vector3 is a structure, so any vector left unset is all zeros. A key built without a scale
    ''' therefore has scale 0,0,0, not 1,1,1.
    ''' </summary>
    Private mobjPosition As Vector3
    Private mobjRotation As Vector3
    Private mobjScale As Vector3

#End Region

#Region "Properties"

    ''' <summary>
    ''' The getters return copies of the structure, so changing one component means assigning a
    ''' whole vector back.
    ''' </summary>
    Public Overridable Property Position() As Vector3 Implements IKeyPRS3.Position
        Get
            Return mobjPosition
        End Get
        Set(ByVal Value As Vector3)
            mobjPosition = Value
        End Set
    End Property

    Public Overridable Property Rotation() As Vector3 Implements IKeyPRS3.Rotation
        Get
            Return mobjRotation
        End Get
        Set(ByVal Value As Vector3)
            mobjRotation = Value
        End Set
    End Property

    Public Overridable Property Scale() As Vector3 Implements IKeyPRS3.Scale
        Get
            Return mobjScale
        End Get
        Set(ByVal Value As Vector3)
            mobjScale = Value
        End Set
    End Property

    Public Overridable Property Time() As Long Implements IKeyPRS3.Time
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
    ''' Sets only the time and leaves all three vectors at zero.
    ''' </summary>
    Public Sub New(ByVal Time As Long)
        Me.New()
        mlngTime = Time
    End Sub

    ''' <summary>
    ''' The arguments run position, rotation, scale, while IKeyPRS3 declares rotation first. Passing
    ''' them in the interface's order would swap position and rotation.
    ''' </summary>
    Public Sub New(ByVal Position As Vector3, ByVal Rotation As Vector3, ByVal Scale As Vector3)
        Me.New()
        mobjPosition = Position
        mobjRotation = Rotation
        mobjScale = Scale
    End Sub

    Public Sub New(ByVal Time As Long, ByVal Position As Vector3, ByVal Rotation As Vector3, ByVal Scale As Vector3)
        Me.New()
        mlngTime = Time
        mobjPosition = Position
        mobjRotation = Rotation
        mobjScale = Scale
    End Sub

#End Region

End Class
End Namespace
