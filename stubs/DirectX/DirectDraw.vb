' Stand-in for Managed DirectX 9 DirectDraw (Microsoft.DirectX.DirectDraw). A Surface keeps a
' System.Drawing bitmap: fills, blits and flips work on it, and the primary surface paints the
' part of itself under its Clipper's window into that window.

Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.DirectX.DirectDraw

    Public Enum CreateFlags
        [Default] = 0
    End Enum

    <Flags()> Public Enum CooperativeLevelFlags
        FullscreenExclusive = &H11
        Normal = &H8
        AllowModeX = &H40
    End Enum

    <Flags()> Public Enum DrawFlags
        Wait = &H1000000
    End Enum

    <Flags()> Public Enum DrawFastFlags
        Wait = &H10
    End Enum

    <Flags()> Public Enum FlipFlags
        Wait = &H1
    End Enum

    Public Class Device
        Implements IDisposable

        Public CooperativeLevel As CooperativeLevelFlags
        Public DisplayMode As Size

        Public Sub New(ByVal Flags As CreateFlags)
        End Sub

        ''' <summary>
        ''' Window is ignored and only the flags are kept, so neither the display nor the window
        ''' changes as they would under DirectDraw.
        ''' </summary>
        Public Sub SetCooperativeLevel(ByVal Window As Control, ByVal Flags As CooperativeLevelFlags)
            CooperativeLevel = Flags
        End Sub

        ''' <summary>
        ''' Only records the size, once the exclusive full-screen level is set; the screen's real
        ''' mode is left untouched, unlike DirectDraw, which switches it.
        ''' </summary>
        Public Sub SetDisplayMode(ByVal Width As Integer, ByVal Height As Integer, ByVal BitCount As Integer, ByVal RefreshRate As Integer, ByVal UseStandardVga As Boolean)
            If (CooperativeLevel And CooperativeLevelFlags.FullscreenExclusive) <> CooperativeLevelFlags.FullscreenExclusive Then _
                Throw New DirectXException("SetDisplayMode needs the exclusive full-screen level.")
            DisplayMode = New Size(Width, Height)
        End Sub

        ''' <summary>
        ''' Only forgets the recorded size, since the screen's mode was never changed.
        ''' </summary>
        Public Sub RestoreDisplayMode()
            DisplayMode = Size.Empty
        End Sub

        ''' <summary>The set display mode, else the screen's size.</summary>
        Friend ReadOnly Property ScreenSize() As Size
            Get
                If DisplayMode.IsEmpty Then Return Screen.PrimaryScreen.Bounds.Size
                Return DisplayMode
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SurfaceCaps
        Public PrimarySurface, OffScreenPlain, Flip, Complex, BackBuffer As Boolean

        Public Sub Clear()
            PrimarySurface = False : OffScreenPlain = False : Flip = False : Complex = False : BackBuffer = False
        End Sub
    End Class

    Public Class PixelFormat
        Public RgbBitCount As Integer
    End Class

    Public Class SurfaceDescription
        Public SurfaceCaps As New SurfaceCaps
        Public Width, Height, BackBufferCount As Integer
        Public PixelFormatStructure As New PixelFormat

        Public Sub New()
        End Sub

        Public Sub New(ByVal Caps As SurfaceCaps)
            SurfaceCaps = Caps
        End Sub
    End Class

    ''' <summary>The display modes of the Direct3D stand-in's adapter, in 16 and 32 bits.</summary>
    Public Class DisplayModesCollection
        Implements IEnumerable

        Private ReadOnly mobjModes As New List(Of SurfaceDescription)

        Public Sub New(ByVal Device As Device)
            For Each Depth As Direct3D.Format In New Direct3D.Format() {Direct3D.Format.R5G6B5, Direct3D.Format.X8R8G8B8}
                For Each M As Direct3D.DisplayMode In Direct3D.Manager.Adapters(0).SupportedDisplayModes(Depth)
                    Dim D As New SurfaceDescription
                    D.Width = M.Width
                    D.Height = M.Height
                    D.PixelFormatStructure.RgbBitCount = If(Depth = Direct3D.Format.R5G6B5, 16, 32)
                    mobjModes.Add(D)
                Next
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mobjModes.GetEnumerator()
        End Function
    End Class

    Public Class Clipper
        Public Window As Control

        Public Sub New(ByVal Device As Device)
        End Sub
    End Class

    Public Class Surface
        Implements IDisposable

        Public Clipper As Clipper
        Private mobjBitmap As Bitmap
        Private mobjAttached As Surface

        Public Sub New(ByVal Description As SurfaceDescription, ByVal Device As Device)
            If Device Is Nothing Then Throw New ArgumentNullException("Device")
            If Description.SurfaceCaps.PrimarySurface Then
                mobjBitmap = New Bitmap(Device.ScreenSize.Width, Device.ScreenSize.Height)
                If Description.BackBufferCount > 0 Then
                    mobjAttached = New Surface(New Bitmap(mobjBitmap.Width, mobjBitmap.Height))
                End If
            Else
                mobjBitmap = New Bitmap(Description.Width, Description.Height)
            End If
        End Sub

        Public Sub New(ByVal File As String, ByVal Description As SurfaceDescription, ByVal Device As Device)
            If Device Is Nothing Then Throw New ArgumentNullException("Device")
            Using Image As New Bitmap(File)
                mobjBitmap = New Bitmap(Image)
            End Using
        End Sub

        Private Sub New(ByVal Bitmap As Bitmap)
            mobjBitmap = Bitmap
        End Sub

        Public ReadOnly Property Bitmap() As Bitmap
            Get
                Return mobjBitmap
            End Get
        End Property

        Public Sub ColorFill(ByVal Color As Color)
            ColorFill(New Rectangle(Point.Empty, mobjBitmap.Size), Color)
        End Sub

        Public Sub ColorFill(ByVal Color As Integer)
            ColorFill(System.Drawing.Color.FromArgb(Color))
        End Sub

        Public Sub ColorFill(ByVal Destination As Rectangle, ByVal Color As Integer)
            ColorFill(Destination, System.Drawing.Color.FromArgb(Color))
        End Sub

        Public Sub ColorFill(ByVal Destination As Rectangle, ByVal Color As Color)
            Using G As Graphics = Graphics.FromImage(mobjBitmap), B As New SolidBrush(Color)
                G.CompositingMode = Drawing2D.CompositingMode.SourceCopy
                G.FillRectangle(B, Destination)
            End Using
        End Sub

        ''' <summary>Stretches Source over Destination.</summary>
        Public Sub Draw(ByVal Destination As Rectangle, ByVal Source As Surface, ByVal Flags As DrawFlags)
            Using G As Graphics = Graphics.FromImage(mobjBitmap)
                ' Nearest pixel, sampled at pixel centres: no blending past Destination's edges.
                G.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                G.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
                G.DrawImage(Source.Bitmap, Destination)
            End Using
            Paint()
        End Sub

        ''' <summary>Copies Source unscaled with its top-left at X, Y.</summary>
        Public Sub DrawFast(ByVal X As Integer, ByVal Y As Integer, ByVal Source As Surface, ByVal Flags As DrawFastFlags)
            Using G As Graphics = Graphics.FromImage(mobjBitmap)
                G.DrawImageUnscaled(Source.Bitmap, X, Y)
            End Using
            Paint()
        End Sub

        ''' <summary>Swaps the images of this surface and its attached back buffer (or Override).</summary>
        Public Sub Flip(ByVal Override As Surface, ByVal Flags As FlipFlags)
            Dim Other As Surface = If(Override, mobjAttached)
            If Other Is Nothing Then Throw New DirectXException("The surface has no back buffer to flip with.")
            Dim B As Bitmap = mobjBitmap
            mobjBitmap = Other.mobjBitmap
            Other.mobjBitmap = B
            Paint()
        End Sub

        Public Function GetAttachedSurface(ByVal Caps As SurfaceCaps) As Surface
            ' Only the back buffer made with a primary surface can be returned: any caps without
            ' BackBuffer throw, whereas DirectDraw searches the attached surfaces for matching
            ' caps.
            If mobjAttached Is Nothing OrElse Not Caps.BackBuffer Then Throw New DirectXException("No attached surface has these caps.")
            Return mobjAttached
        End Function

        ''' <summary>Paints the part of this (screen-sized) surface under the clipper's window into it.</summary>
        Private Sub Paint()
            If Clipper Is Nothing OrElse Clipper.Window Is Nothing OrElse Not Clipper.Window.IsHandleCreated Then Exit Sub
            Dim W As Control = Clipper.Window
            Using G As Graphics = W.CreateGraphics()
                G.DrawImage(mobjBitmap, New Rectangle(Point.Empty, W.ClientSize), New Rectangle(W.PointToScreen(Point.Empty), W.ClientSize), GraphicsUnit.Pixel)
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If mobjBitmap IsNot Nothing Then mobjBitmap.Dispose()
        End Sub
    End Class

End Namespace
