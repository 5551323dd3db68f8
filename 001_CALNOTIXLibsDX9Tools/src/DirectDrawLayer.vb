' Holds one DirectDraw surface together with the description used to build it, so the surface can
' be thrown away and rebuilt on a device from the same settings. Both constructors start with an
' empty description, which callers fill through SurfaceDescription before calling ReCreateSrface.
' That call disposes the held surface and creates a new one from the description, optionally
' loading image data from a file.
Imports Microsoft.DirectX.DirectDraw

Public Class DirectDrawLayer

    ''' <summary>
    ''' Owned by this object once ReCreateSrface runs, because each rebuild disposes the previous
    ''' surface first.
    ''' </summary>
    Private mobjSurface As Surface
    Private mobjDDSD As SurfaceDescription

#Region "Auto-Property: Surface"

    Public Property Surface() As Surface

        Get
            Return mobjSurface
        End Get

        Set(ByVal Value As Surface)

            mobjSurface = Value

        End Set

    End Property

#End Region

    Public Sub New()

        TEnter("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.New", True)

        mobjDDSD = New SurfaceDescription

        TExit("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.New", True)

    End Sub

    ''' <summary>
    ''' Adopts an existing surface; a later ReCreateSrface will dispose it.
    ''' </summary>
    Public Sub New(ByVal Surface As Surface)

        TEnter("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.New", True)

        mobjSurface = Surface
        mobjDDSD = New SurfaceDescription

        TExit("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.New", True)

    End Sub

    Public Sub ReCreateSrface(ByVal Device As Device)

        TEnter("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.ReCreateSrface", True)

        If Not mobjSurface Is Nothing Then mobjSurface.Dispose()
        mobjSurface = Nothing

        mobjSurface = New Surface(mobjDDSD, Device)

        TExit("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.ReCreateSrface", True)

    End Sub

    Public Sub ReCreateSrface(ByVal Device As Device, ByVal File As String)

        TEnter("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.ReCreateSrface", True)

        If Not mobjSurface Is Nothing Then mobjSurface.Dispose()
        mobjSurface = Nothing

        mobjSurface = New Surface(File, mobjDDSD, Device)

        TExit("CALNOTIX.Libs.DX9Tools.DirectDrawLayer.ReCreateSrface", True)

    End Sub

#Region "Auto-Property: SurfaceDescription"

    Public Property SurfaceDescription() As SurfaceDescription

        Get
            Return mobjDDSD
        End Get

        Set(ByVal Value As SurfaceDescription)

            mobjDDSD = Value

        End Set

    End Property

#End Region

End Class
