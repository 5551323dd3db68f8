' Stand-in for Managed DirectX 9 Direct3D (Microsoft.DirectX.Direct3D). There is no renderer here:
' the Device keeps what is set on it and counts clears, scenes, presents and draws, drawing
' nothing. Manager describes one adapter whose current mode is the screen's size.

Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.DirectX.Direct3D

    Public Enum Format
        R5G6B5 = 23
        X8R8G8B8 = 22
        A8R8G8B8 = 21
    End Enum

    Public Enum DepthFormat
        D16 = 80
    End Enum

    Public Enum DeviceType
        Hardware = 1
        Software = 3
    End Enum

    <Flags()> Public Enum CreateFlags
        PureDevice = &H10
        SoftwareVertexProcessing = &H20
        HardwareVertexProcessing = &H40
    End Enum

    Public Enum SwapEffect
        Discard = 1
        Copy = 3
    End Enum

    Public Enum PresentInterval
        Immediate = &H80000000
    End Enum

    <Flags()> Public Enum ClearFlags
        Target = 1
        ZBuffer = 2
    End Enum

    Public Enum Blend
        SourceAlpha = 5
        InvSourceAlpha = 6
    End Enum

    Public Enum TextureFilter
        Linear = 2
    End Enum

    Public Enum FillMode
        WireFrame = 2
        Solid = 3
    End Enum

    Public Enum TransformType
        View = 2
        Projection = 3
        World = 256
    End Enum

    Public Enum PrimitiveType
        TriangleStrip = 5
    End Enum

    Public Enum LightType
        Directional = 3
    End Enum

    <Flags()> Public Enum MeshFlags
        Managed = &H220
    End Enum

    <Flags()> Public Enum VertexFormats
        None = 0
        Position = 2
    End Enum

    Public Enum CubeMapFace
        PositiveX = 0
        NegativeX = 1
        PositiveY = 2
        NegativeY = 3
        PositiveZ = 4
        NegativeZ = 5
    End Enum

    Public Enum TextureArgument
        TextureColor = 2
    End Enum

    Public Enum TextureOperation
        Modulate = 4
    End Enum

    Public Enum TextureTransform
        Disable = 0
    End Enum

    Public Class Geometry
        Public Shared Function DegreeToRadian(ByVal Degree As Single) As Single
            Return CSng(Degree * Math.PI / 180)
        End Function

        Public Shared Function RadianToDegree(ByVal Radian As Single) As Single
            Return CSng(Radian * 180 / Math.PI)
        End Function
    End Class

    Public Structure DisplayMode
        Public Width As Integer
        Public Height As Integer
        Public Format As Format

        Public Sub New(ByVal Width As Integer, ByVal Height As Integer, ByVal Format As Format)
            Me.Width = Width
            Me.Height = Height
            Me.Format = Format
        End Sub
    End Structure

    Public Structure DeviceCaps
        Public SupportsHardwareTransformAndLight As Boolean
        Public SupportsPureDevice As Boolean
    End Structure

    Public Structure Caps
        Public DeviceCaps As DeviceCaps
    End Structure

    ''' <summary>The one adapter: its current mode is the primary screen's size in X8R8G8B8.</summary>
    Public Class AdapterInformation
        Public ReadOnly Adapter As Integer

        Friend Sub New(ByVal Adapter As Integer)
            Me.Adapter = Adapter
        End Sub

        Public ReadOnly Property CurrentDisplayMode() As DisplayMode
            Get
                Dim S As Size = Screen.PrimaryScreen.Bounds.Size
                Return New DisplayMode(S.Width, S.Height, Format.X8R8G8B8)
            End Get
        End Property

        ''' <summary>The screen's own size and three common sizes, in the 16- and 32-bit formats.</summary>
        Public ReadOnly Property SupportedDisplayModes(ByVal Depth As Format) As DisplayMode()
            Get
                ' A fixed list of four modes is returned instead of the modes the adapter reports,
                ' as Direct3D would. Formats other than X8R8G8B8 and R5G6B5 give an empty list.
                If Depth <> Format.X8R8G8B8 And Depth <> Format.R5G6B5 Then Return New DisplayMode() {}
                Dim S As DisplayMode = CurrentDisplayMode
                Return New DisplayMode() {New DisplayMode(640, 480, Depth), New DisplayMode(800, 600, Depth),
                    New DisplayMode(1024, 768, Depth), New DisplayMode(S.Width, S.Height, Depth)}
            End Get
        End Property
    End Class

    Public Class Manager
        Public Shared ReadOnly Property Adapters(ByVal Index As Integer) As AdapterInformation
            Get
                ' Only adapter 0 exists here and any other index throws, whereas Managed DirectX
                ' lists every adapter in the system.
                If Index <> 0 Then Throw New ArgumentOutOfRangeException("Index")
                Return New AdapterInformation(Index)
            End Get
        End Property

        Public Shared Function CheckDeviceType(ByVal Adapter As Integer, ByVal Type As DeviceType, ByVal DisplayFormat As Format, ByVal BackBufferFormat As Format, ByVal Windowed As Boolean) As Boolean
            ' Always True whatever the formats, while Direct3D answers from what the adapter
            ' actually supports.
            Return True
        End Function

        Public Shared Function CheckDepthStencilMatch(ByVal Adapter As Integer, ByVal Type As DeviceType, ByVal AdapterFormat As Format, ByVal RenderTargetFormat As Format, ByVal DepthStencilFormat As DepthFormat) As Boolean
            ' Also always True here, with no check of the depth format against the render target.
            Return True
        End Function

        Public Shared Function GetDeviceCaps(ByVal Adapter As Integer, ByVal Type As DeviceType) As Caps
            Dim C As Caps
            ' Fixed caps: hardware transform and lighting and a pure device are reported for any
            ' adapter, unlike Direct3D, which reads them from the hardware.
            C.DeviceCaps.SupportsHardwareTransformAndLight = True
            C.DeviceCaps.SupportsPureDevice = True
            Return C
        End Function
    End Class

    Public Class PresentParameters
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
        Public BackBufferCount As Integer
        Public BackBufferFormat As Format
        Public BackBufferWidth As Integer
        Public BackBufferHeight As Integer
        Public PresentationInterval As PresentInterval
        Public AutoDepthStencilFormat As DepthFormat
        Public EnableAutoDepthStencil As Boolean
    End Class

    Public Class RenderStates
        Public ZBufferEnable As Boolean
        Public Lighting As Boolean
        Public AlphaBlendEnable As Boolean
        Public SourceBlend As Blend
        Public DestinationBlend As Blend
        Public Ambient As Color
        Public FillMode As FillMode = FillMode.Solid
    End Class

    Public Class SamplerStates
        Public MinFilter As TextureFilter
        Public MagFilter As TextureFilter
    End Class

    Public Structure Material
        Public Diffuse As Color
    End Structure

    Public Class Light
        Public Type As LightType
        Public Direction As Vector3
        Public Ambient As Color
        Public Diffuse As Color
    End Class

    Public Structure Viewport
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public MinZ As Single
        Public MaxZ As Single
    End Structure

    ''' <summary>The renderer stand-in: keeps what is set on it and counts what it is asked to do.</summary>
    Public Class Device
        Implements IDisposable

        Public ReadOnly PresentationParameters As PresentParameters
        Public ReadOnly RenderState As New RenderStates
        Public Material As Material
        Public Clears, Scenes, Presents, Draws As Integer
        Private ReadOnly mobjSamplers(15) As SamplerStates
        Private ReadOnly mobjTextures(15) As BaseTexture
        Private ReadOnly mobjTransforms As New Dictionary(Of TransformType, Matrix)

        ''' <summary>
        ''' Adapter, Type, Target and Flags are ignored and nothing is created for the window.
        ''' Direct3D builds a device for that window and throws when it cannot.
        ''' </summary>
        Public Sub New(ByVal Adapter As Integer, ByVal Type As DeviceType, ByVal Target As IntPtr, ByVal Flags As CreateFlags, ByVal Parameters As PresentParameters)
            PresentationParameters = Parameters
            For i As Integer = 0 To 15
                mobjSamplers(i) = New SamplerStates
            Next
        End Sub

        Public ReadOnly Property SamplerState(ByVal Stage As Integer) As SamplerStates
            Get
                Return mobjSamplers(Stage)
            End Get
        End Property

        Public Sub SetTransform(ByVal State As TransformType, ByVal M As Matrix)
            mobjTransforms(State) = M
        End Sub

        Public Function GetTransform(ByVal State As TransformType) As Matrix
            If mobjTransforms.ContainsKey(State) Then Return mobjTransforms(State)
            Return Matrix.Identity
        End Function

        Public Sub SetTexture(ByVal Stage As Integer, ByVal Texture As BaseTexture)
            mobjTextures(Stage) = Texture
        End Sub

        Public Function GetTexture(ByVal Stage As Integer) As BaseTexture
            Return mobjTextures(Stage)
        End Function

        Public Sub Clear(ByVal Flags As ClearFlags, ByVal Color As Color, ByVal ZDepth As Single, ByVal Stencil As Integer)
            Clear(Flags, Color.ToArgb, ZDepth, Stencil)
        End Sub

        ''' <summary>
        ''' Only counts the call. Direct3D would fill the render target and depth buffer.
        ''' </summary>
        Public Sub Clear(ByVal Flags As ClearFlags, ByVal Color As Integer, ByVal ZDepth As Single, ByVal Stencil As Integer)
            Clears += 1
        End Sub

        Public Sub BeginScene()
            Scenes += 1
        End Sub

        Public Sub EndScene()
        End Sub

        ''' <summary>
        ''' Only counts the call and shows no back buffer. Every Present overload ends here, so
        ''' Presents counts all of them.
        ''' </summary>
        Public Sub Present()
            Presents += 1
        End Sub

        Public Sub Present(ByVal Window As IntPtr)
            Present()
        End Sub

        Public Sub Present(ByVal Window As Control)
            Present()
        End Sub

        Public Sub Present(ByVal Rect As Rectangle, ByVal SourceRectangle As Boolean)
            Present()
        End Sub

        Public Sub Present(ByVal Rect As Rectangle, ByVal Window As IntPtr, ByVal SourceRectangle As Boolean)
            Present()
        End Sub

        Public Sub Present(ByVal Rect As Rectangle, ByVal Window As Control, ByVal SourceRectangle As Boolean)
            Present()
        End Sub

        Public Sub Present(ByVal Source As Rectangle, ByVal Destination As Rectangle, ByVal Window As IntPtr)
            Present()
        End Sub

        ''' <summary>
        ''' Counts the call without drawing or reading VertexStreamZeroData, which Direct3D would
        ''' render.
        ''' </summary>
        Public Sub DrawUserPrimitives(ByVal Type As PrimitiveType, ByVal PrimitiveCount As Integer, ByVal VertexStreamZeroData As Object)
            Draws += 1
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class BaseTexture
    End Class

    Public Class Texture
        Inherits BaseTexture
        Public ReadOnly Width, Height As Integer

        Friend Sub New(ByVal Width As Integer, ByVal Height As Integer)
            Me.Width = Width
            Me.Height = Height
        End Sub
    End Class

    Public Class TextureLoader
        ''' <summary>Reads the image with System.Drawing and keeps its size.</summary>
        Public Shared Function FromFile(ByVal Device As Device, ByVal File As String) As Texture
            Using B As New Bitmap(File)
                ' The texture keeps only the image's width and height, with no pixel data on any
                ' device, unlike Direct3D's loader, which creates a real texture from the file.
                Return New Texture(B.Width, B.Height)
            End Using
        End Function
    End Class

    Public Class Font
    End Class

    Public Class GraphicsStream
    End Class

    Public Structure VertexElement
    End Structure

    Public Structure ExtendedMaterial
        Public Material3D As Material
        Public TextureFilename As String
    End Structure

    Public Class Mesh
        Public ReadOnly Device As Device
        Public ReadOnly NumberFaces, NumberVertices As Integer

        Public Sub New(ByVal NumFaces As Integer, ByVal NumVertices As Integer, ByVal Options As MeshFlags, ByVal VertexFormat As VertexFormats, ByVal Device As Device)
            If Device Is Nothing Then Throw New ArgumentNullException("Device")
            Me.Device = Device
            NumberFaces = NumFaces
            NumberVertices = NumVertices
        End Sub

        Public Sub New(ByVal NumFaces As Integer, ByVal NumVertices As Integer, ByVal Options As MeshFlags, ByVal Declaration As GraphicsStream, ByVal Device As Device)
            Me.New(NumFaces, NumVertices, Options, VertexFormats.None, Device)
        End Sub

        Public Sub New(ByVal NumFaces As Integer, ByVal NumVertices As Integer, ByVal Options As MeshFlags, ByVal Declaration As VertexElement(), ByVal Device As Device)
            Me.New(NumFaces, NumVertices, Options, VertexFormats.None, Device)
        End Sub

        ''' <summary>A box has 12 triangles over 24 vertices (four per face).</summary>
        Public Shared Function Box(ByVal Device As Device, ByVal Width As Single, ByVal Height As Single, ByVal Depth As Single) As Mesh
            ' Width, Height and Depth are ignored: the mesh carries only fixed face and vertex
            ' counts, while Direct3D builds box geometry of that size.
            Return New Mesh(12, 24, MeshFlags.Managed, VertexFormats.Position, Device)
        End Function

        ''' <summary>
        ''' Reads the Material blocks of a text .x file: the faceColor (first four numbers) becomes
        ''' the diffuse colour and a TextureFilename block the texture name. Materials stays Nothing
        ''' when there is none.
        ''' </summary>
        Public Shared Function FromFile(ByVal File As String, ByVal Options As MeshFlags, ByVal Device As Device, ByRef Materials As ExtendedMaterial()) As Mesh
            Dim Text As String = IO.File.ReadAllText(File)
            ' Only text .x files are read; binary or compressed .x files throw here, though
            ' Direct3D loads them. The mesh returned has no faces or vertices.
            If Not Text.StartsWith("xof ") OrElse Text.Substring(8, 4) <> "txt " Then Throw New DirectXException("Not a text .x file: " & File)
            Dim Found As New List(Of ExtendedMaterial)
            Dim Blocks = Text.Split(New String() {"Material "}, StringSplitOptions.None)
            For b As Integer = 1 To Blocks.Length - 1
                If Blocks(b - 1).TrimEnd().EndsWith("template") Then Continue For
                Dim Body As String = Blocks(b).Substring(Blocks(b).IndexOf("{"c) + 1)
                Dim Numbers = Body.Split(New Char() {";"c, ","c, "{"c, "}"c, " "c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim C(3) As Integer
                For i As Integer = 0 To 3
                    C(i) = CInt(Single.Parse(Numbers(i), Globalization.CultureInfo.InvariantCulture) * 255)
                Next
                Dim M As New ExtendedMaterial
                M.Material3D.Diffuse = Color.FromArgb(C(3), C(0), C(1), C(2))
                Dim t As Integer = Body.IndexOf("TextureFilename")
                If t >= 0 Then
                    Dim q1 As Integer = Body.IndexOf(""""c, t)
                    M.TextureFilename = Body.Substring(q1 + 1, Body.IndexOf(""""c, q1 + 1) - q1 - 1)
                End If
                Found.Add(M)
            Next
            If Found.Count > 0 Then Materials = Found.ToArray()
            Return New Mesh(0, 0, Options, VertexFormats.None, Device)
        End Function

        Public Sub DrawSubset(ByVal AttributeId As Integer)
            ' Adds to the owning device's Draws counter instead of drawing the subset.
            Device.Draws += 1
        End Sub
    End Class

    Public Class CustomVertex
        Public Structure PositionTextured
            Public X, Y, Z, Tu, Tv As Single

            Public Sub New(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal Tu As Single, ByVal Tv As Single)
                Me.X = X : Me.Y = Y : Me.Z = Z : Me.Tu = Tu : Me.Tv = Tv
            End Sub

            Public Function GetPosition() As Vector3
                Return New Vector3(X, Y, Z)
            End Function

            Public Sub SetPosition(ByVal V As Vector3)
                X = V.X : Y = V.Y : Z = V.Z
            End Sub
        End Structure

        Public Structure TransformedColoredTextured
            Public X, Y, Z, Rhw As Single
            Public Color As Integer
            Public Tu, Tv As Single

            Public Sub New(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, ByVal Rhw As Single, ByVal Color As Integer, ByVal Tu As Single, ByVal Tv As Single)
                Me.X = X : Me.Y = Y : Me.Z = Z : Me.Rhw = Rhw : Me.Color = Color : Me.Tu = Tu : Me.Tv = Tv
            End Sub
        End Structure
    End Class

    Public Class TextureState
        Public AlphaArgument0, AlphaArgument1, AlphaArgument2 As TextureArgument
        Public AlphaOperation As TextureOperation
        Public BumpEnvironmentLuminanceOffset, BumpEnvironmentLuminanceScale As Single
        Public BumpEnvironmentMaterial00, BumpEnvironmentMaterial01 As Single
        Public BumpEnvironmentMaterial10, BumpEnvironmentMaterial11 As Single
        Public ColorArgument0, ColorArgument1, ColorArgument2 As TextureArgument
        Public ColorOperation As TextureOperation
        Public ConstantColor As Color
        Public ResultArgument As TextureArgument
        Public TextureCoordinateIndex As Integer
        Public TextureTransform As TextureTransform
    End Class

    ''' <summary>The eight texture stages' states.</summary>
    Public Class TextureStates
        Private ReadOnly mobjStates(7) As TextureState

        Public Sub New()
            For i As Integer = 0 To 7
                mobjStates(i) = New TextureState
            Next
        End Sub

        Public ReadOnly Property TextureState(ByVal Stage As Integer) As TextureState
            Get
                Return mobjStates(Stage)
            End Get
        End Property
    End Class

    ''' <summary>Keeps what each Draw and DrawTransform was given; draws nothing.</summary>
    Public Class Sprite
        Public ReadOnly Device As Device
        Public Draws As Integer
        Public Texture As Texture
        Public SourceRectangle As Rectangle
        Public Scaling, RotationCenter, Position As Vector2
        Public Rotation As Single
        Public Transform As Matrix
        Public Color As Integer

        Public Sub New(ByVal Device As Device)
            Me.Device = Device
        End Sub

        Public Sub Draw(ByVal Texture As Texture, ByVal SourceRectangle As Rectangle, ByVal Scaling As Vector2, ByVal RotationCenter As Vector2, ByVal Rotation As Single, ByVal Position As Vector2, ByVal Color As Color)
            Draw(Texture, SourceRectangle, Scaling, RotationCenter, Rotation, Position, Color.ToArgb)
        End Sub

        Public Sub Draw(ByVal Texture As Texture, ByVal SourceRectangle As Rectangle, ByVal Scaling As Vector2, ByVal RotationCenter As Vector2, ByVal Rotation As Single, ByVal Position As Vector2, ByVal Color As Integer)
            Keep(Texture, SourceRectangle, Color)
            Me.Scaling = Scaling
            Me.RotationCenter = RotationCenter
            Me.Rotation = Rotation
            Me.Position = Position
        End Sub

        Public Sub DrawTransform(ByVal Texture As Texture, ByVal SourceRectangle As Rectangle, ByVal Transform As Matrix, ByVal Color As Color)
            Keep(Texture, SourceRectangle, Color.ToArgb)
            Me.Transform = Transform
        End Sub

        Private Sub Keep(ByVal Texture As Texture, ByVal SourceRectangle As Rectangle, ByVal Color As Integer)
            Draws += 1
            Me.Texture = Texture
            Me.SourceRectangle = SourceRectangle
            Me.Color = Color
        End Sub
    End Class

End Namespace
