' Wraps a Direct3D device bound to a window handle and drives the per-frame cycle of clear,
' BeginScene, EndScene and Present. The constructors fill one PresentParameters object.
' OneTimeInit then checks the device type and depth format, creates the device with fixed render
' and sampler states, and sets the default clear flags. The frame methods call straight through to
' that device. Dispose releases the device and clears both it and the present parameters.
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing
Imports System.Windows.Forms

Public Class DX9Graphics
    Implements IDisposable

    ''' <summary>
    ''' Created only by OneTimeInit and set back to Nothing by CleanUp; every frame method calls
    ''' into it without a check, so they all need a constructed, undisposed instance.
    ''' </summary>
    Protected mobjD3D As Device
    ''' <summary>
    ''' Filled by the constructors before the device is created and passed to it; after that, the
    ''' property setter refuses to replace it.
    ''' </summary>
    Protected mobjPresent As New PresentParameters
    ''' <summary>
    ''' Selects which buffers each Clear overload wipes; OneTimeInit sets it to Target plus ZBuffer.
    ''' </summary>
    Protected menuClearFlags As ClearFlags

    Public Property PresentParameters() As PresentParameters
        Get
            Return mobjPresent
        End Get
        Set(ByVal Value As PresentParameters)
            ' The device exists from construction until Dispose, so in practice the setter throws
            ' on any live instance and only accepts a value after disposal.
            If (Not (mobjD3D Is Nothing)) Then
                Throw New Exceptions.DX9ToolsCanNotSetPresentParameters
            Else
                mobjPresent = Value
            End If
        End Set
    End Property

    Public Property ClearFlags() As ClearFlags
        Get
            Return menuClearFlags
        End Get
        Set(ByVal Value As ClearFlags)
            menuClearFlags = Value
        End Set
    End Property

    Public Sub Clear()
        ' Clears to black, with depth 1.0 (the far end of the 0 to 1 depth range) and stencil 0.
        mobjD3D.Clear(menuClearFlags, Color.Black, 1.0F, 0)
    End Sub

    Public Sub Clear(ByVal Color As Drawing.Color)
        mobjD3D.Clear(menuClearFlags, Color, 1.0F, 0)
    End Sub

    Public Sub Clear(ByVal Color As Int32)
        ' The Int32 overloads take a packed ARGB colour; for example, &HFF0000FF is opaque blue.
        mobjD3D.Clear(menuClearFlags, Color, 1.0F, 0)
    End Sub

#Region " Depth Settings "
    ''' <summary>
    ''' The stencil value only matters if ClearFlags includes Stencil, and the D16 depth format
    ''' chosen in OneTimeInit has no stencil bits.
    ''' </summary>
    Public Sub Clear(ByVal ZDepth As Single, ByVal Stencil As Int32)
        mobjD3D.Clear(menuClearFlags, Color.Black, ZDepth, Stencil)
    End Sub

    Public Sub Clear(ByVal Color As Drawing.Color, ByVal ZDepth As Single, ByVal Stencil As Int32)
        mobjD3D.Clear(menuClearFlags, Color, ZDepth, Stencil)
    End Sub

    Public Sub Clear(ByVal Color As Int32, ByVal ZDepth As Single, ByVal Stencil As Int32)
        mobjD3D.Clear(menuClearFlags, Color, ZDepth, Stencil)
    End Sub
#End Region

#Region " Begin Scene "

    'with a default color
    Public Sub BeginScene(Optional ByVal DoClear As Boolean = True)
        ' Clearing happens before BeginScene; pass False to keep the previous back buffer and
        ' depth contents.
        If DoClear Then
            Clear()
        End If

        mobjD3D.BeginScene()
    End Sub

    'with a set color
    Public Sub BeginScene(ByVal Color As Drawing.Color)
        ' The colour overloads always clear; only the parameterless form can skip the clear.
        Clear(Color)
        mobjD3D.BeginScene()
    End Sub

    Public Sub BeginScene(ByVal Color As Int32)
        Clear(Color)
        mobjD3D.BeginScene()
    End Sub


#Region " Advanced Exception for zdepth and stencil access "
    'with defualt color
    Public Sub BeginScene(ByVal ZDepth As Single, ByVal Stencil As Int32)
        Clear(ZDepth, Stencil)
        mobjD3D.BeginScene()
    End Sub

    'with set color
    Public Sub BeginScene(ByVal Color As Drawing.Color, ByVal ZDepth As Single, ByVal Stencil As Int32)
        Clear(Color, ZDepth, Stencil)
        mobjD3D.BeginScene()
    End Sub

    Public Sub BeginScene(ByVal Color As Int32, ByVal ZDepth As Single, ByVal Stencil As Int32)
        Clear(Color, ZDepth, Stencil)
        mobjD3D.BeginScene()
    End Sub
#End Region

#End Region

#Region " End Scene "
    Public Sub EndScene(Optional ByVal DoPresent As Boolean = True)
        ' EndScene must come before Present; pass False to end the scene without presenting, then
        ' call Present separately.
        mobjD3D.EndScene()
        If DoPresent Then
            mobjD3D.Present()
        End If
    End Sub

    ''' <summary>
    ''' The overloads that take a window or handle present the frame into that target instead of the
    ''' window the device was created on; rectangle and flag arguments pass straight to
    ''' Device.Present.
    ''' </summary>
    Public Sub EndScene(ByVal RectPresent As Rectangle, ByVal OverrideWindowHandle As IntPtr, ByVal SourceRectangle As Boolean)
        mobjD3D.EndScene()
        mobjD3D.Present(RectPresent, OverrideWindowHandle, SourceRectangle)
    End Sub

    Public Sub EndScene(ByVal OverrideWindowHandle As IntPtr)
        mobjD3D.EndScene()
        mobjD3D.Present(OverrideWindowHandle)
    End Sub

    Public Sub EndScene(ByVal SourceRectangle As Rectangle, ByVal DestRectangle As Rectangle, ByVal OverrideWindowHandle As IntPtr)
        mobjD3D.EndScene()
        mobjD3D.Present(SourceRectangle, DestRectangle, OverrideWindowHandle)
    End Sub

    Public Sub EndScene(ByVal RectPresent As Rectangle, ByVal SourceRectangle As Boolean)
        mobjD3D.EndScene()
        mobjD3D.Present(RectPresent, SourceRectangle)
    End Sub

    Public Sub EndScene(ByVal RectPresent As Rectangle, ByVal OverrideWindow As Control, ByVal SourceRectangle As Boolean)
        mobjD3D.EndScene()
        mobjD3D.Present(RectPresent, OverrideWindow, SourceRectangle)
    End Sub

    Public Sub EndScene(ByVal OverrideWindow As Control)
        mobjD3D.EndScene()
        mobjD3D.Present(OverrideWindow)
    End Sub
#End Region

#Region " Present "
    ''' <summary>
    ''' These Present overloads mirror the EndScene ones without ending the scene, for use after
    ''' EndScene(False).
    ''' </summary>
    Public Sub Present()
        mobjD3D.Present()
    End Sub

    Public Sub Present(ByVal RectPresent As Rectangle, ByVal OverrideWindowHandle As IntPtr, ByVal SourceRectangle As Boolean)
        mobjD3D.Present(RectPresent, OverrideWindowHandle, SourceRectangle)
    End Sub

    Public Sub Present(ByVal OverrideWindowHandle As IntPtr)
        mobjD3D.Present(OverrideWindowHandle)
    End Sub

    Public Sub Present(ByVal SourceRectangle As Rectangle, ByVal DestRectangle As Rectangle, ByVal OverrideWindowHandle As IntPtr)
        mobjD3D.Present(SourceRectangle, DestRectangle, OverrideWindowHandle)
    End Sub

    Public Sub Present(ByVal RectPresent As Rectangle, ByVal SourceRectangle As Boolean)
        mobjD3D.Present(RectPresent, SourceRectangle)
    End Sub

    Public Sub Present(ByVal RectPresent As Rectangle, ByVal OverrideWindow As Control, ByVal SourceRectangle As Boolean)
        mobjD3D.Present(RectPresent, OverrideWindow, SourceRectangle)
    End Sub

    Public Sub Present(ByVal OverrideWindow As Control)
        mobjD3D.Present(OverrideWindow)
    End Sub
#End Region

    ''' <summary>
    ''' Exposes the live device for drawing calls; it is Nothing after Dispose.
    ''' </summary>
    Public ReadOnly Property Device() As Microsoft.DirectX.Direct3D.Device
        Get
            Return mobjD3D
        End Get
    End Property

    ''' <summary>
    ''' Creates the device on the control's window, sized to its client area.
    ''' </summary>
    Public Sub New(ByVal Target As Control, Optional ByVal Adapter As Integer = 0)
        ' A form whose client area is 640 by 480 gets a 640 by 480 back buffer through the chain
        ' to the width and height constructor.
        Me.New(Target.Handle, Target.ClientSize, Adapter)
    End Sub

    Public Sub New(ByVal Target As IntPtr, ByVal Size As Size, Optional ByVal Adapter As Integer = 0)
        Me.New(Target, Size.Width, Size.Height, Adapter)
    End Sub

    ''' <summary>
    ''' Windowed setup: a single back buffer in the adapter's current display format, with Discard
    ''' swapping. Discard leaves back buffer contents undefined after each Present, so every frame
    ''' must be redrawn.
    ''' </summary>
    Public Sub New(ByVal Target As IntPtr, ByVal Width As Int32, ByVal Height As Int32, Optional ByVal Adapter As Integer = 0)

        TEnter("CALNOTIX.Libs.DX9Tools.DX9Graphics.New", True)
        TDataDump(Adapter.ToString, "Adapter", "CALNOTIX.Libs.DX9Tools.DX9Graphics.New")
        Try
            mobjPresent.Windowed = True
            mobjPresent.SwapEffect = SwapEffect.Discard
            mobjPresent.BackBufferCount = 1
            ' Using the display format means CheckDeviceType in OneTimeInit compares that format
            ' with itself.
            mobjPresent.BackBufferFormat = Microsoft.DirectX.Direct3D.Manager.Adapters(Adapter).CurrentDisplayMode.Format
            mobjPresent.BackBufferWidth = Width
            mobjPresent.BackBufferHeight = Height
            OneTimeInit(Target, Adapter)
        Catch ex As Exception
            Throw New Exceptions.DX9ToolsBaseError("Could not initialise graphics.", ex)
        End Try
        TExit("CALNOTIX.Libs.DX9Tools.DX9Graphics.New", True)
    End Sub


    Public Sub New(ByVal Target As Control, ByVal Width As Integer, ByVal Height As Integer, ByVal Depth As Format, Optional ByVal Adapter As Integer = 0)
        Me.New(Target.Handle, Width, Height, Depth, Adapter)
    End Sub

    ''' <summary>
    ''' Sets up a chosen size and back buffer format, checked against the adapter's modes first;
    ''' Windowed is left as the fresh PresentParameters holds it.
    ''' </summary>
    Public Sub New(ByVal Target As IntPtr, ByVal Width As Integer, ByVal Height As Integer, ByVal Depth As Format, Optional ByVal Adapter As Integer = 0)
        TEnter("CALNOTIX.Libs.DX9Tools.DX9Graphics.New", True)
        TDataDump(Width.ToString, "Width", "CALNOTIX.Libs.DX9Tools.DX9Graphics.New")
        TDataDump(Height.ToString, "Height", "CALNOTIX.Libs.DX9Tools.DX9Graphics.New")
        TDataDump(Depth.ToString, "Depth", "CALNOTIX.Libs.DX9Tools.DX9Graphics.New")
        TDataDump(Adapter.ToString, "Adapter", "CALNOTIX.Libs.DX9Tools.DX9Graphics.New")
        Try
            ' The mode error thrown here is caught below and rethrown as DX9ToolsBaseError, so
            ' callers find DX9ToolsModeNotAvailible only as InnerException.
            If (Not GeneralHelpers.ModeAvailible(Adapter, Width, Height, Depth)) Then
                Throw New Exceptions.DX9ToolsModeNotAvailible("Could not verify that the selected resolution is compatable with the hardware", Exceptions.DX9TErrorCode.ModeNotAvailible)
            End If
            mobjPresent.BackBufferWidth = Width
            mobjPresent.BackBufferHeight = Height
            mobjPresent.BackBufferCount = 1
            ' Copy keeps the back buffer intact after Present, and Immediate presents without
            ' waiting for vertical retrace, so frames may tear.
            mobjPresent.SwapEffect = Microsoft.DirectX.Direct3D.SwapEffect.Copy
            mobjPresent.PresentationInterval = PresentInterval.Immediate
            mobjPresent.BackBufferFormat = Depth
            OneTimeInit(Target, Adapter)
        Catch ex As Exception
            Throw New Exceptions.DX9ToolsBaseError("Could not initialize graphics.", ex)
        End Try
        TExit("CALNOTIX.Libs.DX9Tools.DX9Graphics.New", True)
    End Sub

    ''' <summary>
    ''' Runs once per instance, called from the constructors after the present parameters are
    ''' filled, since the device type check, depth check and device creation all read them.
    ''' </summary>
    Private Sub OneTimeInit(ByVal Target As IntPtr, Optional ByVal Adapter As Integer = 0)
        Dim Caps As Caps
        Dim Flags As CreateFlags
        Dim DevType As DeviceType = DeviceType.Hardware
        Dim Info As AdapterInformation = Manager.Adapters(Adapter)
        TEnter("CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit", True)
        ' Tries Hardware first and Software second; the loop runs at most twice and throws if both
        ' types fail.
        While Not Manager.CheckDeviceType(Adapter, DevType, Info.CurrentDisplayMode.Format, mobjPresent.BackBufferFormat, mobjPresent.Windowed)
            Select Case DevType
                Case DeviceType.Hardware
                    DevType = DeviceType.Software
                    TInfo("CheckDeviceType failed for hardware.", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")
                Case DeviceType.Software
                    TInfo("CheckDeviceType failed for software.", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")
                    Throw New Exceptions.DX9ToolsCouldNotCreateDevice("CheckDeviceType returned False for Hardware and software using the fallowing parameters ..." & vbNewLine & "---------------------------------" & vbNewLine & "CurrentDisplayMode.Format: " & Info.CurrentDisplayMode.Format.ToString & vbNewLine & "BackBufferFormat: " & mobjPresent.BackBufferFormat.ToString & vbNewLine & "Windowed: " & mobjPresent.Windowed.ToString)
            End Select
        End While
        Select Case DevType
            Case DeviceType.Hardware
                TInfo("CheckDeviceType success for hardware.", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")
            Case DeviceType.Software
                TInfo("CheckDeviceType success for software.", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")
        End Select
        TInfo("Checking depth stencil")
        ' D16 is checked with the back buffer format given as both the adapter format and the
        ' render target format. It is the only depth format tried, so an adapter without it fails
        ' construction.
        If Manager.CheckDepthStencilMatch(Adapter, DevType, mobjPresent.BackBufferFormat, mobjPresent.BackBufferFormat, DepthFormat.D16) Then
            mobjPresent.AutoDepthStencilFormat = DepthFormat.D16
            mobjPresent.EnableAutoDepthStencil = True
            TInfo("Adapter (" & Adapter.ToString & ") supports 16bit depth buffer.", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")
        Else
            TInfo("Adapter (" & Adapter.ToString & ") does not support 32bit depth buffer.", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")
            Throw New Exceptions.DX9ToolsBaseError("Direct3D Adapter does not support 16bit depth buffers.")
        End If


        ' Caps come from the device type that passed the checks above, so the vertex processing
        ' flags chosen below match that type.
        Caps = Manager.GetDeviceCaps(Adapter, DevType)

        ' Hardware transform and lighting leads to hardware vertex processing, made pure when
        ' supported; otherwise software processing. A pure device does not return render state, so
        ' code must not read RenderState back.
        If (Caps.DeviceCaps.SupportsHardwareTransformAndLight) Then
            If (Caps.DeviceCaps.SupportsPureDevice) Then
                Flags = CreateFlags.PureDevice Or CreateFlags.HardwareVertexProcessing
            Else
                Flags = CreateFlags.HardwareVertexProcessing
            End If
        Else
            Flags = CreateFlags.SoftwareVertexProcessing
        End If
        TDataDump(Flags.ToString, "DevFlags", "CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit")

        mobjD3D = New Device(Info.Adapter, DevType, Target, Flags, mobjPresent)

        If mobjD3D Is Nothing Then
            DevType = DeviceType.Software
            mobjD3D = New Device(Info.Adapter, DevType, Target, Flags, mobjPresent)
        End If

        If (mobjD3D Is Nothing) Then
            Throw New Exceptions.DX9ToolsCouldNotCreateDevice("Cound not create hardware or software device.")
        End If

        ' Set after the device exists so the parameterless Clear wipes colour and depth; clearing
        ' depth works because the auto depth stencil was enabled above.
        menuClearFlags = ClearFlags.Target Or ClearFlags.ZBuffer

        ' Turns depth testing on and fixed-function lighting off, so vertices keep their own
        ' colours; these states are written once here and never read back.
        mobjD3D.RenderState.ZBufferEnable = True
        mobjD3D.RenderState.Lighting = False
        mobjD3D.RenderState.AlphaBlendEnable = True
        ' Standard alpha blend: output = source times source alpha + destination times (1 - source
        ' alpha). A pixel with alpha 64 of 255 contributes about 25% over 75% of what is behind
        ' it.
        mobjD3D.RenderState.SourceBlend = Blend.SourceAlpha
        mobjD3D.RenderState.DestinationBlend = Blend.InvSourceAlpha

        ' Linear minification and magnification apply to texture stage 0 only; other stages keep
        ' Direct3D defaults.
        mobjD3D.SamplerState(0).MinFilter = TextureFilter.Linear
        mobjD3D.SamplerState(0).MagFilter = TextureFilter.Linear
        ' Mid-grey ambient light, which only has an effect where Lighting is switched back on.
        mobjD3D.RenderState.Ambient = System.Drawing.Color.FromArgb(128, 128, 128)


        ' A Camera built on the new device runs UpdateVP once and is then dropped, so only the
        ' state UpdateVP leaves on the device remains.
        With New Camera(mobjD3D)
            .UpdateVP()
        End With


        TExit("CALNOTIX.Libs.DX9Tools.DX9Graphics.OneTimeInit", True)
    End Sub

    ''' <summary>
    ''' The Nothing check makes every Dispose call after the first do nothing; the present
    ''' parameters are cleared only when a device existed.
    ''' </summary>
    Private Sub CleanUp()
        TEnter("CALNOTIX.Libs.DX9Tools.DX9Graphics.CleanUp", True)
        If (Not (mobjD3D Is Nothing)) Then
            mobjD3D.Dispose()
            mobjD3D = Nothing
            mobjPresent = Nothing
        End If
        TExit("CALNOTIX.Libs.DX9Tools.DX9Graphics.CleanUp", True)
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        CleanUp()
    End Sub
End Class
