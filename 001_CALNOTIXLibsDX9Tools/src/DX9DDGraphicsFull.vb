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
''' Full-screen exclusive DirectDraw output with a flip chain made of a primary surface and one
''' attached back buffer.
''' </summary>
Public Class DX9DDGraphicsFull

    Private mobjDevice As Device

    Private mobjSurfaceFront As Surface
    Private mobjSurfaceBack As Surface

    Private mobjDestRect As Rectangle

    Private mobjCtrlReference As Control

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
    ''' Restores the display mode and returns the window to the Normal level before the device is
    ''' released.
    ''' </summary>
    Private Sub DoneDirectDraw()

        DoneSurfaces()

        If Not mobjDevice Is Nothing Then

            mobjDevice.RestoreDisplayMode()
            mobjDevice.SetCooperativeLevel(mobjCtrlReference, CooperativeLevelFlags.Normal)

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

    Private Sub OneTimeInit(ByVal Ctrl As Control, ByVal Create As CreateFlags, ByVal Width As Integer, ByVal Height As Integer, ByVal BPP As Integer)


        'make sure we can handle this resolution
        mobjDevice = New Device(Create)
        ' The mode is checked before exclusive access is taken, so an unsupported mode leaves the
        ' display unchanged. The device is released before throwing.
        If GeneralHelpers.ModeAvailible(mobjDevice, Width, Height, BPP) = False Then

            DoneDirectDraw()
            Throw New Exceptions.DX9ToolsModeNotAvailible("Display mode is not availible.", Exceptions.DX9TErrorCode.ModeNotAvailible)

        End If

        ' Exclusive access must be held before SetDisplayMode can change the mode.
        mobjDevice.SetCooperativeLevel(Ctrl, CooperativeLevelFlags.FullscreenExclusive Or CooperativeLevelFlags.AllowModeX)
        mobjDevice.SetDisplayMode(Width, Height, BPP, 0, False)

        ' Kept so DoneDirectDraw can return this window to the Normal cooperative level.
        mobjCtrlReference = Ctrl

        DoneSurfaces()
        InitSurfaces(Ctrl)

    End Sub

    Public Sub New(ByVal Ctrl As Control, ByVal Create As CreateFlags, ByVal Width As Integer, ByVal Height As Integer, ByVal BPP As Integer)

        MyBase.New()

        TEnter("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsFull.New", True)

        TDataDump(Create.ToString, "Create", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsFull.New")
        TDataDump(Width.ToString, "Width", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsFull.New")
        TDataDump(Height.ToString, "Height", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsFull.New")
        TDataDump(BPP.ToString, "BPP", "CALNOTIX.Libs.DX9Tools.DX9DDGraphicsFull.New")

        OneTimeInit(Ctrl, Create, Width, Height, BPP)

        TExit("CALNOTIX.Libs.DX9Tools.DX9DDGraphicsFull.New", True)

    End Sub

    Private Sub InitSurfaces(ByVal Ctrl As Control)

        Dim objSurfaceCaps As New SurfaceCaps
        Dim objSDBack As SurfaceDescription
        Dim objSDFront As SurfaceDescription


        ' Complex plus Flip makes the primary surface the head of a flip chain. BackBufferCount =
        ' 1 adds one attached back buffer.
        With objSurfaceCaps
            .Clear()
            .Flip = True
            .Complex = True
            .PrimarySurface = True
        End With

        objSDFront = New SurfaceDescription(objSurfaceCaps)
        objSDFront.BackBufferCount = 1

        mobjSurfaceFront = New Surface(objSDFront, mobjDevice)
        mobjSurfaceFront.Clipper = New Clipper(mobjDevice)
        mobjSurfaceFront.Clipper.Window = Ctrl

        With objSurfaceCaps
            .Clear()
            .BackBuffer = True
        End With

        objSDBack = New SurfaceDescription(objSurfaceCaps)
        ' The back buffer is part of the chain and is fetched, not created. It therefore has the
        ' display mode size, and this class has no separate resize.
        mobjSurfaceBack = mobjSurfaceFront.GetAttachedSurface(objSurfaceCaps)


    End Sub

    ''' <summary>
    ''' These overloads blit the back buffer onto the front at DestinationRectangle instead of
    ''' flipping.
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
    ''' Swaps the front and back buffers, waiting until the flip can be done.
    ''' </summary>
    Public Sub Present()

        mobjSurfaceFront.Flip(Nothing, FlipFlags.Wait)

    End Sub

    Public Sub Clear()

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Color.Black)

    End Sub

    Public Sub Clear(ByVal Color As Color)

        'Fill the backbuffer surface with a color
        mobjSurfaceBack.ColorFill(Color)

    End Sub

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
    ''' In primary surface coordinates. It stays at 0,0 with no size until set.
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
