Imports Microsoft.DirectX.Direct3D

''' <summary>Shared test fixtures: a stand-in device and textures loaded from small images.</summary>
Friend Module Helpers

    Friend Function NewDevice() As Device
        Return New CALNOTIX.Libs.DX9Tools.DX9Graphics(IntPtr.Zero, 64, 32).Device
    End Function

    Friend Function ImageFile(ByVal Width As Integer, ByVal Height As Integer, ByVal Fill As Color) As String
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
        Using B As New Bitmap(Width, Height), G As Graphics = Graphics.FromImage(B)
            G.Clear(Fill)
            B.Save(File, Imaging.ImageFormat.Png)
        End Using
        Return File
    End Function

    Friend Function NewTexture(ByVal Width As Integer) As Texture
        Return TextureLoader.FromFile(NewDevice(), ImageFile(Width, 4, Color.White))
    End Function

End Module
