#Region "Imports..."

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Imports Microsoft.DirectX
Imports Microsoft.DirectX.DirectDraw

#End Region

''' <summary>
''' Windowed DirectDraw output: a primary surface clipped to one control, plus an off-screen back
''' buffer that Present copies onto it.
''' </summary>
Public Class DX9DDGraphicsWin

    Private mobjDevice As Device

    Private mobjSurfaceFront As Surface
    Private mobjSurfaceBack As Surface

    Private mobjDestRect As Rectangle

#Region "Auto-Property: Device"

    Public Property Device() As Device

        Get
            Return mobjDevice
        End Get

        Set(ByVal Value As Device)

            mobjDevice = Value

        End Set

    End Property

#End Region

#Region "Auto-Property: FrontSurface"

    Public Property FrontSurface() As Surface

        Get
            Return mobjSurfaceFront
        End Get

        Set(ByVal Value As Surface)

            mobjSurfaceFront = Value

        End Set

    End Property

#End Region

#Region "Auto-Property: BackSurface"

    Public Property BackSurface() As Surface

        Get
            Return mobjSurfaceBack
        End Get

        Set(ByVal Value As Surface)

            mobjSurfaceBack = Value

        End Set

    End Property

#End Region

    ''' <summary>
    ''' Surfaces are released before the device that created them.
    ''' </summary>
    Private Sub DoneDirectDraw()

        DoneSurfaces()

        If Not mobjDevice Is Nothing Then

            mobjDevice.Dispose()
            mobjDevice = Nothing

        End If

    End Sub

    Private Sub DoneSurfaces()

        If Not mobjSurfaceBack Is Nothing Then

            mobjSurfaceBack.Dispose()
            mobjSurfaceBack = Nothing

        End If
        If Not mobjSurfaceFront Is Nothing Then

            mobjSurfaceFront.Dispose()
            mobjSurfaceFront = Nothing

        End If

    End Sub

    Private Sub OneTimeInit(ByVal Ctrl As Control, ByVal Create As CreateFlags, ByVal Width As Integer, ByVal Height As Integer)

        mobjDevice = New Device(Create)

        'This only works in Exclusive for Full Screen, For Windowed use what ever is availible
        mobjDevice.SetCooperativeLevel(Ctrl, CooperativeLevelFlags.Normal)

        ' Releases any surfaces left from an earlier setup before new ones are made.
        DoneSurfaces()

        InitSurfaces(Ctrl, Width, Height)

    End Sub

    Public Sub New(ByVal Ctrl As Control, ByVal Create As CreateFlags, ByVal Width As Integer, ByVal Height As Integer)

        MyBase.New()

        TEnter("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

        TDataDump(Create.ToString, "Create", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New")
        TDataDump(Width.ToString, "Width", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New")
        TDataDump(Height.ToString, "Height", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New")

        OneTimeInit(Ctrl, Create, Width, Height)

        TExit("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

    End Sub

    Public Sub New(ByVal Ctrl As Control, ByVal Create As CreateFlags, ByVal BackBufferSize As Size)

        MyBase.New()

        TEnter("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

        TDataDump(Create.ToString, "Create", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New")
        TDataDump(BackBufferSize.ToString, "BackBufferSize", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New")

        OneTimeInit(Ctrl, Create, BackBufferSize.Width, BackBufferSize.Height)

        TExit("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

    End Sub

    Public Sub New(ByVal Ctrl As Control, ByVal Create As CreateFlags)

        MyBase.New()

        TEnter("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

        TDataDump(Create.ToString, "Create", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New")

        OneTimeInit(Ctrl, Create, Ctrl.ClientSize.Width, Ctrl.ClientSize.Height)

        TExit("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

    End Sub

    Public Sub New(ByVal Ctrl As Control)

        MyBase.New()

        TEnter("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

        ' Passing Nothing for Create gives the zero value of CreateFlags.
        OneTimeInit(Ctrl, Nothing, Ctrl.ClientSize.Width, Ctrl.ClientSize.Height)

        TExit("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsWin.New", True)

    End Sub

    Private Sub InitSurfaces(ByVal Ctrl As Control, ByVal Width As Integer, ByVal Height As Integer)

        Dim objSurfaceCaps As New SurfaceCaps

        Dim objSDFront As SurfaceDescription

        If Ctrl Is Nothing Then Throw New ArgumentNullException(NameOf(Ctrl))

        With objSurfaceCaps
            .Clear()
            .PrimarySurface = True
        End With

        ' The primary surface is the whole visible screen, so it is given no width or height.
        objSDFront = New SurfaceDescription(objSurfaceCaps)

        mobjSurfaceFront = New Surface(objSDFront, mobjDevice)
        ' The clipper keeps blits onto the primary surface inside the visible part of the control.
        mobjSurfaceFront.Clipper = New Clipper(mobjDevice)
        mobjSurfaceFront.Clipper.Window = Ctrl

        ' The back buffer starts at the size the constructor was given (the control's client size
        ' where it was given none). A Width of 320 and a Height of 200 give a 320x200 back buffer.
        ResizeBackBuffer(Width, Height)

    End Sub

    Public Sub ResizeBackBuffer(ByVal Ctrl As Control)

        If Ctrl Is Nothing Then Throw New ArgumentNullException(NameOf(Ctrl))

        ResizeBackBuffer(Ctrl.ClientSize.Width, Ctrl.ClientSize.Height)

    End Sub

    ''' <summary>
    ''' Builds a new off-screen plain surface of the given size, and the old contents are lost. Call
    ''' this after the control is resized.
    ''' </summary>
    Public Sub ResizeBackBuffer(ByVal Width As Integer, ByVal Height As Integer)

        Dim objSurfaceCaps As New SurfaceCaps

        Dim objSDBack As SurfaceDescription


        With objSurfaceCaps
            .Clear()
            .OffScreenPlain = True
        End With

        objSDBack = New SurfaceDescription(objSurfaceCaps)
        objSDBack.Width = Width
        objSDBack.Height = Height

        ' The old buffer is disposed before the new one is created, so if creation fails
        ' BackSurface is Nothing.
        If Not mobjSurfaceBack Is Nothing Then mobjSurfaceBack.Dispose()
        mobjSurfaceBack = Nothing

        mobjSurfaceBack = New Surface(objSDBack, mobjDevice)

    End Sub

    Public Sub ResizeBackBuffer(ByVal Size As Size)

        Me.ResizeBackBuffer(Size.Width, Size.Height)

    End Sub

    ''' <summary>
    ''' With Fast, DrawFast copies the back buffer unscaled with its top-left at
    ''' DestinationRectangle.X, Y. Without it, Draw stretches the buffer to fill
    ''' DestinationRectangle. Both wait until the blit can be done.
    ''' </summary>
    Public Sub Present(ByVal Fast As Boolean)
        'Move the contents of the back buffer,
        'ie: blt to the primary surface

        If Fast = True Then
            mobjSurfaceFront.DrawFast(mobjDestRect.X, mobjDestRect.Y, mobjSurfaceBack, DrawFastFlags.Wait)
        Else
            'Just straight out use Draw to blt although this should not be nessary,
            'adding a slower method that will give us stretch and rotate capability
            mobjSurfaceFront.Draw(mobjDestRect, mobjSurfaceBack, DrawFlags.Wait)
        End If

    End Sub

    Public Sub Present(ByVal Fast As DrawFastFlags)
        'Move the contents of the back buffer,
        'ie: blt to the primary surface

        mobjSurfaceFront.DrawFast(mobjDestRect.X, mobjDestRect.Y, mobjSurfaceBack, Fast)

    End Sub

    Public Sub Present(ByVal Flags As DrawFlags)
        'Move the contents of the back buffer,
        'ie: blt to the primary surface

        'Just straight out use Draw to blt although this should not be nessary,
        'adding a slower method that will give us stretch and rotate capability
        mobjSurfaceFront.Draw(mobjDestRect, mobjSurfaceBack, Flags)

    End Sub

    ''' <summary>
    ''' Windowed output always blits, as there is no flip chain to swap.
    ''' </summary>
    Public Sub Present()

        Present(False)

    End Sub

    Public Sub Clear()

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Color.Black)

    End Sub

    Public Sub Clear(ByVal Color As Color)

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Color)

    End Sub

    ''' <summary>
    ''' The Integer is handed to ColorFill as is, with no Color conversion.
    ''' </summary>
    Public Sub Clear(ByVal Color As Integer)

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Color)

    End Sub

    Public Sub Clear(ByVal Destination As Rectangle, ByVal Color As Color)

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Destination, Color)

    End Sub

    Public Sub Clear(ByVal Destination As Rectangle, ByVal Color As Integer)

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Destination, Color)

    End Sub

#Region "Auto-Property: DestinationRectangle"

    ''' <summary>
    ''' In primary surface coordinates, which cover the whole screen. It stays an empty rectangle at
    ''' 0,0 until set.
    ''' </summary>
    Public Property DestinationRectangle() As Rectangle

        Get
            Return mobjDestRect
        End Get

        Set(ByVal Value As Rectangle)

            mobjDestRect = Value

        End Set

    End Property

#End Region

End Class
