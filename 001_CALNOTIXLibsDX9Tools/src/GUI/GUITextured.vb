' Draws a screen-space rectangle from four pre-transformed vertices, with up to eight textures
' held by reference, one per stage. Left, Top, Width and Height are views over the vertex
' coordinates rather than stored fields, and each SetVertexData overload writes into that same
' array. Render sets stages 0 to 7 from the texture array, draws the quad as a two-triangle strip,
' then renders each child held in the GUICollection in index order. Parent is only a stored
' reference.
Imports Microsoft.DirectX

Namespace GUI
Public Class GUITextured
  Implements IGUITextured

#Region "Members"

  Private mobjParent As IGUI
  Private mobjChildren As GUICollection

  ''' <summary>
  ''' Corner vertices indexed by VertexIndex. The array order is the order Render sends to the
  ''' triangle strip.
  ''' </summary>
  Private mobjVerts(3) As Direct3D.CustomVertex.TransformedColoredTextured
  ''' <summary>
  ''' One texture per stage. Slots start as Nothing, which Render binds as no texture.
  ''' </summary>
  Private mobjTexture(8) As Direct3D.Texture

#End Region

#Region "IClientCollection"

  Public Function AddChild(ByVal Item As IGUI) As Integer
    Return mobjChildren.Add(Item)
  End Function

  Public Sub Remove(ByVal Index As Integer)
    mobjChildren.Remove(Index)
  End Sub

  Public Sub Remove(ByVal Index As Integer, ByVal Count As Integer)
    mobjChildren.Remove(Index, Count)
  End Sub

  Public Sub Remove(ByVal G As IGUI)
    mobjChildren.Remove(G)
  End Sub

  Public Property Child(ByVal Index As Integer) As IGUI
    Get
      Return mobjChildren.Item(Index)
    End Get
    Set(ByVal value As IGUI)
      mobjChildren.Item(Index) = value
    End Set
  End Property

  Public ReadOnly Property ChildCount() As Integer Implements IGUI.ChildCount
    Get
      Return mobjChildren.Count
    End Get
  End Property

#End Region

#Region "IGUI"

#Region "Properties"

  Public Property Parent() As IGUI Implements IGUI.Parent
    Get
      Return mobjParent
    End Get
    Set(ByVal value As IGUI)
      mobjParent = value
    End Set
  End Property

  Public Property Height() As Single Implements IGUI.Height
    Get
      ' Height is taken from the left edge only. It agrees with the right edge while the corners
      ' are moved through these setters.
      Return mobjVerts(VertexIndex.BottomLeft).Y - mobjVerts(VertexIndex.TopLeft).Y
    End Get
    Set(ByVal value As Single)
      ' Both bottom corners follow their top corners, so Top stays fixed while the size changes.
      mobjVerts(VertexIndex.BottomLeft).Y = mobjVerts(VertexIndex.TopLeft).Y + value
      mobjVerts(VertexIndex.BottomRight).Y = mobjVerts(VertexIndex.TopRight).Y + value
    End Set
  End Property

  Public Property Left() As Single Implements IGUI.Left
    Get
      Return mobjVerts(VertexIndex.TopLeft).X
    End Get
    Set(ByVal value As Single)
      ' Only the left corners move, so the right edge stays put. With Left 0 and Width 100,
      ' setting Left to 40 leaves Width reading 60.
      mobjVerts(VertexIndex.TopLeft).X = value
      mobjVerts(VertexIndex.BottomLeft).X = value
    End Set
  End Property

  Public Property Top() As Single Implements IGUI.Top
    Get
      Return mobjVerts(VertexIndex.TopLeft).Y
    End Get
    Set(ByVal value As Single)
      ' Only the top corners move, so the bottom edge stays and Height changes by the opposite
      ' amount.
      mobjVerts(VertexIndex.TopLeft).Y = value
      mobjVerts(VertexIndex.TopRight).Y = value
    End Set
  End Property

  Public Property Width() As Single Implements IGUI.Width
    Get
      Return mobjVerts(VertexIndex.TopRight).X - mobjVerts(VertexIndex.TopLeft).X
    End Get
    Set(ByVal value As Single)
      ' The right corners are placed from the current left corners, so set Left before Width.
      mobjVerts(VertexIndex.TopRight).X = mobjVerts(VertexIndex.TopLeft).X + value
      mobjVerts(VertexIndex.BottomRight).X = mobjVerts(VertexIndex.BottomLeft).X + value
    End Set
  End Property

  Public ReadOnly Property Vertexes(ByVal Index As VertexIndex) As Direct3D.CustomVertex.TransformedColoredTextured Implements IGUI.Vertexes
    Get
      ' Returns a copy of the vertex structure. Edits to it do not reach the quad.
      Return mobjVerts(Index)
    End Get
  End Property

  Public ReadOnly Property Vertexes() As Direct3D.CustomVertex.TransformedColoredTextured()
    Get
      ' The live array itself, so writes through it change what Render draws.
      Return mobjVerts
    End Get
  End Property

#End Region

  Public Overridable Sub Render(ByVal Device As Microsoft.DirectX.Direct3D.Device, Optional ByVal RenderChildren As Boolean = True) Implements IGUI.Render
    ' All eight stages are set on each draw, unassigned ones to Nothing, so a texture bound by an
    ' earlier element does not stay on this quad.
    Device.SetTexture(0, mobjTexture(0))
    Device.SetTexture(1, mobjTexture(1))
    Device.SetTexture(2, mobjTexture(2))
    Device.SetTexture(3, mobjTexture(3))
    Device.SetTexture(4, mobjTexture(4))
    Device.SetTexture(5, mobjTexture(5))
    Device.SetTexture(6, mobjTexture(6))
    Device.SetTexture(7, mobjTexture(7))

    ' Four vertices in strip order give two triangles covering the rectangle.
    Device.DrawUserPrimitives(Direct3D.PrimitiveType.TriangleStrip, 2, mobjVerts)

    If RenderChildren Then
      ' Children draw after this quad, in collection order, with the same flag passed down. Empty
      ' slots are skipped.
      For i As Integer = 0 To mobjChildren.Count - 1
        If mobjChildren(i) IsNot Nothing Then mobjChildren(i).Render(Device, RenderChildren)
      Next
    End If

  End Sub

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Texture coordinates run 0 to 1 across the corners, with Z 0 and the given color and RHW on all
  ''' four; every texture slot starts as Nothing. Example: (0, 0, 100, 25) gives corners at X 0 and
  ''' 100 and at Y 0 and 25.
  ''' </summary>
  Public Sub New(ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single, ByVal Color As System.Drawing.Color, ByVal RHW As Single)
    MyBase.New()
    mobjChildren = New GUICollection
    SetVertexData(VertexIndex.TopLeft, New Direct3D.CustomVertex.TransformedColoredTextured(Left, Top, 0, RHW, Color.ToArgb, 0, 0))
    SetVertexData(VertexIndex.TopRight, New Direct3D.CustomVertex.TransformedColoredTextured(Left + Width, Top, 0, RHW, Color.ToArgb, 1, 0))
    SetVertexData(VertexIndex.BottomLeft, New Direct3D.CustomVertex.TransformedColoredTextured(Left, Top + Height, 0, RHW, Color.ToArgb, 0, 1))
    SetVertexData(VertexIndex.BottomRight, New Direct3D.CustomVertex.TransformedColoredTextured(Left + Width, Top + Height, 0, RHW, Color.ToArgb, 1, 1))
  End Sub

  Public Sub New(ByVal Bounds As Rectangle, ByVal Color As System.Drawing.Color, ByVal RHW As Single)
    Me.New(Bounds.Left, Bounds.Top, Bounds.Width, Bounds.Height, Color, RHW)
  End Sub

  Public Sub New(ByVal Location As Point, ByVal Size As Size, ByVal Color As System.Drawing.Color, ByVal RHW As Single)
    Me.New(Location.X, Location.Y, Size.Width, Size.Height, Color, RHW)
  End Sub

  Public Sub New(ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single)
    Me.New(Left, Top, Width, Height, System.Drawing.Color.White, 0)
  End Sub

  Public Sub New(ByVal Bounds As Rectangle)
    Me.New(Bounds.Left, Bounds.Top, Bounds.Width, Bounds.Height, System.Drawing.Color.White, 0)
  End Sub

  Public Sub New()
    Me.New(0, 0, 100, 25, System.Drawing.Color.White, 0)
  End Sub

  Public Sub New(ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single, ByVal Color As System.Drawing.Color)
    Me.New(Left, Top, Width, Height, Color, 0)
  End Sub

  Public Sub New(ByVal Bounds As Rectangle, ByVal Color As System.Drawing.Color)
    Me.New(Bounds.Left, Bounds.Top, Bounds.Width, Bounds.Height, Color, 0)
  End Sub

  Public Sub New(ByVal Color As System.Drawing.Color)
    Me.New(0, 0, 100, 25, Color, 0)
  End Sub

#End Region

#Region "IGUIColored"

  Public Sub SetVertexData(ByVal Index As VertexIndex, ByVal V As Direct3D.CustomVertex.TransformedColoredTextured)
    mobjVerts(Index) = V
  End Sub

  ''' <summary>
  ''' The array element is edited in place, so position, color and RHW are kept.
  ''' </summary>
  Public Sub SetVertexData(ByVal Index As VertexIndex, ByVal TextureCords As Vector2)
    mobjVerts(Index).Tu = TextureCords.X
    mobjVerts(Index).Tv = TextureCords.Y
  End Sub

  Public Sub SetVertexData(ByVal Index As VertexIndex, ByVal Tu As Single, ByVal Tv As Single)
    mobjVerts(Index).Tu = Tu
    mobjVerts(Index).Tv = Tv
  End Sub

  ''' <summary>
  ''' Applies one RHW to all four corners.
  ''' </summary>
  Public Sub SetVertexData(ByVal RHW As Single)
    mobjVerts(VertexIndex.TopLeft).Rhw = RHW
    mobjVerts(VertexIndex.TopRight).Rhw = RHW
    mobjVerts(VertexIndex.BottomLeft).Rhw = RHW
    mobjVerts(VertexIndex.BottomRight).Rhw = RHW
  End Sub

  Public Sub SetVertexData(ByVal Index As VertexIndex, ByVal RHW As Single)
    mobjVerts(Index).Rhw = RHW
  End Sub

  Public Sub SetVertexData(ByVal Color As System.Drawing.Color)
    mobjVerts(VertexIndex.TopLeft).Color = Color.ToArgb
    mobjVerts(VertexIndex.TopRight).Color = Color.ToArgb
    mobjVerts(VertexIndex.BottomLeft).Color = Color.ToArgb
    mobjVerts(VertexIndex.BottomRight).Color = Color.ToArgb
  End Sub

  Public Sub SetVertexData(ByVal Index As VertexIndex, ByVal Color As System.Drawing.Color)
    mobjVerts(Index).Color = Color.ToArgb
  End Sub

  ''' <summary>
  ''' Position goes first because Width and Height measure from the current left and top corners.
  ''' Sizing first would let the later moves change the size.
  ''' </summary>
  Public Sub SetVertexData(ByVal Bounds As Rectangle)
    Left = Bounds.Left
    Top = Bounds.Top
    Width = Bounds.Width
    Height = Bounds.Height
  End Sub

  ''' <summary>
  ''' Moves only the left and top corners, so the far edges stay and the size changes.
  ''' </summary>
  Public Sub SetVertexData(ByVal Location As Point)
    Left = Location.X
    Top = Location.Y
  End Sub

  Public Sub SetVertexData(ByVal Size As Size)
    Width = Size.Width
    Height = Size.Height
  End Sub

  Public Sub SetVertexData(ByVal Location As Point, ByVal Size As Size)
    Left = Location.X
    Top = Location.Y
    Width = Size.Width
    Height = Size.Height
  End Sub

#End Region

#Region "IGUITextured"

  ''' <summary>
  ''' Render binds the stored texture on the next draw. Only stages 0 to 7 are bound there, and a
  ''' stage outside the array throws IndexOutOfRangeException.
  ''' </summary>
  Public Property Texture(ByVal Stage As Integer) As Direct3D.Texture
    Get
      Return mobjTexture(Stage)
    End Get
    Set(ByVal value As Direct3D.Texture)
      mobjTexture(Stage) = value
    End Set
  End Property

  ''' <summary>
  ''' Uses the enum's numeric value as the array slot.
  ''' </summary>
  Public Property Texture(ByVal Stage As TextureStage) As Direct3D.Texture
    Get
      Return mobjTexture(Stage)
    End Get
    Set(ByVal value As Direct3D.Texture)
      mobjTexture(Stage) = value
    End Set
  End Property

#End Region

End Class
End Namespace
