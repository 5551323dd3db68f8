' Animated form of the rectangle font: each of the 256 character codes maps to its own
' AnimatedStripCollection. The texture, index and flag are stored for ITextureReference as they
' are in D3DGraphicFont.
Imports Microsoft.DirectX.Direct3D

Public Class D3DGraphicFontAnimated
    Implements CALNOTIX.Libs.DX9Tools.Interfaces.ITextureReference

    ''' <summary>
    ''' Declared with upper bound 255, which gives 256 elements indexed 0 to 255; the constructor
    ''' fills each one.
    ''' </summary>
    Dim mobjChars(255) As CALNOTIX.Libs.DX9Tools.Collections.AnimatedStripCollection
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
    ''' The setter replaces the whole collection for a code, so assigning Nothing empties that slot
    ''' and later reads of it return Nothing.
    ''' </summary>
    Default Public Property Chars(ByVal Index As Integer) As CALNOTIX.Libs.DX9Tools.Collections.AnimatedStripCollection
        Get
            Return mobjChars(Index)
        End Get
        Set(ByVal Value As CALNOTIX.Libs.DX9Tools.Collections.AnimatedStripCollection)
            mobjChars(Index) = Value
        End Set
    End Property

    Public Sub New()
        Dim intIndex As Integer

        TEnter("CALNOTIX.Libs.DX9Tools.D3DGraphicFontAnimated.New", True)
        ' Every slot gets its own empty collection up front, so reading any code from 0 to 255
        ' after construction yields an object to add to rather than Nothing.
        For intIndex = mobjChars.GetLowerBound(0) To mobjChars.GetUpperBound(0)
            mobjChars(intIndex) = New CALNOTIX.Libs.DX9Tools.Collections.AnimatedStripCollection
        Next
        TExit("CALNOTIX.Libs.DX9Tools.D3DGraphicFontAnimated.New", True)
    End Sub

End Class
