' Holds one source rectangle per character code for a font drawn from a texture. It also holds the
' texture, an index and a flag, exposed through ITextureReference. The class only stores these
' values; no drawing happens here.
Imports Microsoft.DirectX.Direct3D

Public Class D3DGraphicFont
    Implements CALNOTIX.Libs.DX9Tools.Interfaces.ITextureReference

    ''' <summary>
    ''' 256 slots cover codes 0 to 255; an unset slot holds an empty Rectangle, and an index outside
    ''' that range throws IndexOutOfRangeException.
    ''' </summary>
    Dim mobjChars As System.Drawing.Rectangle() = New System.Drawing.Rectangle(255) {}
    Dim mintTextureIndex As Integer
    Dim mblnUseTextureIndex As Boolean = True

    Dim mobjTexture As Microsoft.DirectX.Direct3D.Texture

    Public Property Texture() As Texture Implements Interfaces.ITextureReference.Texture
        Get
            Return mobjTexture
        End Get
        Set(ByVal Value As Texture)
            mobjTexture = Value
        End Set
    End Property

    Public Property UseTextureIndex() As Boolean Implements Interfaces.ITextureReference.UseTextureIndex
        Get
            Return mblnUseTextureIndex
        End Get
        Set(ByVal Value As Boolean)
            mblnUseTextureIndex = Value
        End Set
    End Property

    Public Property TextureIndex() As Integer Implements Interfaces.ITextureReference.TextureIndex
        Get
            Return mintTextureIndex
        End Get
        Set(ByVal Value As Integer)
            mintTextureIndex = Value
        End Set
    End Property


    ''' <summary>
    ''' Default property, so font(65) reads or replaces the rectangle for code 65.
    ''' </summary>
    Default Public Property Chars(ByVal Index As Integer) As System.Drawing.Rectangle
        Get
            Return mobjChars(Index)
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            mobjChars(Index) = Value
        End Set
    End Property

    Public Sub New()
        TEnter("CALNOTIX.Libs.DX9Tools.D3DGraphicFont.New", True)
        TExit("CALNOTIX.Libs.DX9Tools.D3DGraphicFont.New", True)
    End Sub

End Class
