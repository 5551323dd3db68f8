' Implements the colour key as a plain holder of a Long time and an Integer colour. Every
' constructor overload chains to the parameterless one and then assigns its fields. The
' System.Drawing.Color forms pack the colour with ToArgb, so both ways of giving a colour end in
' the same Integer field.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#End Region

#Region "Imports"

Imports CALNOTIX.Libs.DX9Tools.Animation

#End Region

Namespace Animation

Public Class KeyColor
    Implements IKeyColor

#Region "Locals"

    Private mlngTime As Long
    Private mintColor As Integer

#End Region

#Region "Properties"

    Public Overridable Property Time() As Long Implements IKeyColor.Time
        Get
            Return mlngTime
        End Get
        Set(ByVal Value As Long)
            mlngTime = Value
        End Set
    End Property

    Public Overridable Property Color() As Integer Implements IKeyColor.Color
        Get
            Return mintColor
        End Get
        Set(ByVal Value As Integer)
            mintColor = Value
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
    ''' This overload and New(ByVal Time As Long) differ only in parameter type. An Integer argument
    ''' picks this one, so New(100) sets the colour, not the time; pass 100L to set the time.
    ''' </summary>
    Public Sub New(ByVal C As Integer)
        Me.New()
        mintColor = C
    End Sub

    Public Sub New(ByVal Time As Long, ByVal C As Integer)
        Me.New()
        mlngTime = Time
        mintColor = C
    End Sub

    Public Sub New(ByVal C As System.Drawing.Color)
        Me.New()
        ' ToArgb packs alpha, red, green and blue into one Integer, so opaque colours become
        ' negative; for example, Color.White becomes -1.
        mintColor = C.ToArgb
    End Sub

    Public Sub New(ByVal Time As Long, ByVal C As System.Drawing.Color)
        Me.New()
        mlngTime = Time
        mintColor = C.ToArgb
    End Sub

#End Region

End Class

End Namespace
