' Holds one frame of an animated strip: a Long time, a Long last-time value and the Rectangle to
' copy from the source image. Values are stored exactly as given, with no validation. Every
' constructor places its assignments between a TEnter call and a TExit call that pass the same
' qualified name. The properties are Overridable, so subclasses can intercept reads and writes.
#Region "Option Statements"

Option Strict On
Option Explicit On
Option Compare Binary

#Const TraceAll = True
#Const CompileTrace = True

#End Region

#Region "Imports"

Imports System.Drawing

#End Region

Namespace Animation

Public Class AnimatedStripItem

#Region " Declarations "

#Region "   Locals  "

    ''' <summary>
    ''' Both time fields start at 0 and stay 0 unless a constructor or a setter assigns them.
    ''' Negative values are kept unchanged.
    ''' </summary>
    Private mlngTime As Long = 0
    Private mlngLastTime As Long = 0
    ''' <summary>
    ''' Rectangle is a structure, so an unset source is the empty rectangle at 0,0, and the getter
    ''' returns a copy. Callers change it by assigning a whole new rectangle.
    ''' </summary>
    Private mobjSource As Rectangle

#End Region    'Locals 

#Region "   Properties  "

    Public Overridable Property Time() As Long
        Get
            Return Me.mlngTime
        End Get
        Set(ByVal Value As Long)
            Me.mlngTime = Value
        End Set
    End Property

    Public Overridable Property LastTime() As Long
        Get
            Return Me.mlngLastTime
        End Get
        Set(ByVal Value As Long)
            Me.mlngLastTime = Value
        End Set
    End Property

    Public Overridable Property SourceRectangle() As Rectangle
        Get
            Return Me.mobjSource
        End Get
        Set(ByVal Value As Rectangle)
            Me.mobjSource = Value
        End Set
    End Property

#End Region    'Properties 

#Region "   Constructors    "

    ''' <summary>
    ''' With no arguments every field keeps its default: both times are 0 and the source rectangle
    ''' is empty.
    ''' </summary>
    Sub New()
        TEnter("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
        TExit("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
    End Sub

    Sub New(ByVal Time As Long)
        TEnter("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
        mlngTime = Time
        TExit("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
    End Sub

    ''' <summary>
    ''' The Long and Rectangle overloads differ only by type, so New(5) picks the Time form and
    ''' leaves the rectangle empty.
    ''' </summary>
    Sub New(ByVal Source As Rectangle)
        TEnter("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
        mobjSource = Source
        TExit("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
    End Sub

    Public Sub New(ByVal Time As Long, ByVal Source As Rectangle)
        TEnter("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
        mlngTime = Time
        mobjSource = Source
        TExit("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
    End Sub

    ''' <summary>
    ''' Only this overload sets LastTime; the other constructors leave it at 0.
    ''' </summary>
    Public Sub New(ByVal Time As Long, ByVal LastTime As Long, ByVal Source As Rectangle)
        TEnter("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
        mlngTime = Time
        mlngLastTime = LastTime
        mobjSource = Source
        TExit("CALNOTIX.Libs.DX9Tools.Animation.AnimatedStripItem.New", True)
    End Sub

#End Region    'Constructors  


#End Region    ' Declarations 

End Class
End Namespace
