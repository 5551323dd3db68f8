' Models one rectangular GUI element as a quad of four pre-transformed, coloured, textured
' vertices that can hold child elements of the same interface. The constructors build the quad,
' and the Left, Top, Width and Height properties and the SetVertexData overloads edit its corners
' in place. Render draws the quad as a two-triangle strip, then draws each child in slot order.
' Position and size are not stored separately but read back from the corner vertices, so every
' geometry change goes through the vertex array.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Imports System
Imports System.Drawing


Namespace GUI

Public Class GUI
    Implements IGUI

    Private mobjParent As IGUI

    ''' <summary>
    ''' Four entries once constructed, indexed by VertexIndex; Render hands the array to the device
    ''' in this order, so the corner order decides how the two strip triangles cover the quad.
    ''' </summary>
    Private mobjVerts As CustomVertex.TransformedColoredTextured()

    Private mobjChildren As GUICollection


    ''' <summary>
    ''' Returns the slot index the collection chose, which reuses the first empty slot; indices stay
    ''' fixed because removals leave holes instead of shifting later children.
    ''' </summary>
    Public Function AddChild(ByVal Item As IGUI) As Integer

        Return mobjChildren.Add(Item)

    End Function

    Public Sub Remove(Index As Integer)

        mobjChildren.Remove(Index)

    End Sub

    Public Sub Remove(Index As Integer, Count As Integer)

        mobjChildren.Remove(Index, Count)

    End Sub

    Public Sub Remove(G As IGUI)

        mobjChildren.Remove(G)

    End Sub

    Public Sub New(ByVal Left As Single,
                   ByVal Top As Single,
                   ByVal Width As Single,
                   ByVal Height As Single,
                   ByVal Color As Color,
                   ByVal RHW As Single)

        ' Must run before the SetVertexData calls below, since ReDim with an upper bound of 3
        ' creates the four corner slots.
        ReDim mobjVerts(3)

        mobjChildren = New GUICollection

        ' Texture coordinates run from 0,0 at the top-left to 1,1 at the bottom-right, so a
        ' texture spans the whole quad; Left 10, Top 5, Width 100 and Height 20 put the corners at
        ' (10,5), (110,5), (10,25) and (110,25).
        SetVertexData(VertexIndex.TopLeft, New CustomVertex.TransformedColoredTextured(Left, Top, 0, RHW, Color.ToArgb, 0, 0))
        SetVertexData(VertexIndex.TopRight, New CustomVertex.TransformedColoredTextured(Left + Width, Top, 0, RHW, Color.ToArgb, 1, 0))

        SetVertexData(VertexIndex.BottomLeft, New CustomVertex.TransformedColoredTextured(Left, Top + Height, 0, RHW, Color.ToArgb, 0, 1))
        SetVertexData(VertexIndex.BottomRight, New CustomVertex.TransformedColoredTextured(Left + Width, Top + Height, 0, RHW, Color.ToArgb, 1, 1))

    End Sub

    Public Sub New(ByVal Bounds As Rectangle,
                   ByVal Color As Color,
                   ByVal RHW As Single)

        Me.New(Bounds.Left, Bounds.Top, Bounds.Width, Bounds.Height, Color, RHW)

    End Sub
    Public Sub New(ByVal Location As Point,
                   ByVal Size As Size,
                   ByVal Color As Color,
                   ByVal RHW As Single)

        Me.New(Location.X, Location.Y, Size.Width, Size.Height, Color, RHW)

    End Sub
    Public Sub New(ByVal Left As Single,
                   ByVal Top As Single,
                   ByVal Width As Single,
                   ByVal Height As Single)

        Me.New(Left, Top, Width, Height, Color.White, 0)

    End Sub
    Public Sub New(ByVal Bounds As Rectangle)

        Me.New(Bounds.Left, Bounds.Top, Bounds.Width, Bounds.Height, Color.White, 0)

    End Sub
    ''' <summary>
    ''' Defaults to a 100 by 25 white quad at the origin with an RHW of 0.
    ''' </summary>
    Public Sub New()

        Me.New(0, 0, 100, 25, Color.White, 0)

    End Sub
    Public Sub New(ByVal Left As Single,
                   ByVal Top As Single,
                   ByVal Width As Single,
                   ByVal Height As Single,
                   ByVal Color As Color)

        Me.New(Left, Top, Width, Height, Color, 0)

    End Sub
    Public Sub New(ByVal Bounds As Rectangle,
                   ByVal Color As Color)

        Me.New(Bounds.Left, Bounds.Top, Bounds.Width, Bounds.Height, Color, 0)

    End Sub
    Public Sub New(ByVal Color As Color)

        Me.New(0, 0, 100, 25, Color, 0)

    End Sub

    ''' <summary>
    ''' Reads and writes go straight to the collection slot, so an index past the current slot count
    ''' throws rather than growing the list, and assigning Nothing empties the slot.
    ''' </summary>
    Public Property Child(ByVal Index As Integer) As IGUI

        Get
            Return mobjChildren.Item(Index)
        End Get

        Set(ByVal Value As IGUI)

            mobjChildren.Item(Index) = Value

        End Set

    End Property

    ''' <summary>
    ''' Returns the number of Child controls
    ''' </summary>
    ReadOnly Property ChildCount() As Integer Implements IGUI.ChildCount
        Get
            ' Counts slots, including empty ones left by removals, not only live children.
            Return mobjChildren.Count
        End Get
    End Property

#Region "Auto-Property: Parent"


    Public Property Parent() As IGUI Implements IGUI.Parent

        Get
            Return mobjParent
        End Get

        Set(ByVal Value As IGUI)

            mobjParent = Value

        End Set

    End Property

#End Region

#Region "Auto-Property: Height"


    Public Property Height() As Single Implements IGUI.Height

        Get
            ' Measured on the left edge only, e.g. a top-left Y of 5 and a bottom-left Y of 25
            ' give 20.
            Return mobjVerts(VertexIndex.BottomLeft).Y - mobjVerts(VertexIndex.TopLeft).Y
        End Get

        Set(ByVal Value As Single)

            ' Anchors the top edge and moves both bottom corners, so the top must already be in
            ' place when Height is set.
            mobjVerts(VertexIndex.BottomLeft).Y = mobjVerts(VertexIndex.TopLeft).Y + Value
            mobjVerts(VertexIndex.BottomRight).Y = mobjVerts(VertexIndex.TopRight).Y + Value

        End Set

    End Property

#End Region

#Region "Auto-Property: Left"


    Public Property Left() As Single Implements IGUI.Left

        Get
            Return mobjVerts(VertexIndex.TopLeft).X
        End Get

        Set(ByVal Value As Single)

            ' Only the left corners move, so the right edge stays put and Width changes: with Left
            ' 10 and Width 100, setting Left to 30 makes Width read 80.
            mobjVerts(VertexIndex.TopLeft).X = Value
            mobjVerts(VertexIndex.BottomLeft).X = Value

        End Set

    End Property

#End Region

#Region "Auto-Property: Top"


    Public Property Top() As Single Implements IGUI.Top

        Get
            Return mobjVerts(VertexIndex.TopLeft).Y
        End Get

        Set(ByVal Value As Single)

            ' Only the top corners move, so Height changes by the opposite amount.
            mobjVerts(VertexIndex.TopLeft).Y = Value
            mobjVerts(VertexIndex.TopRight).Y = Value

        End Set

    End Property

#End Region

#Region "Auto-Property: Width"


    Public Property Width() As Single Implements IGUI.Width

        Get
            Return mobjVerts(VertexIndex.TopRight).X - mobjVerts(VertexIndex.TopLeft).X
        End Get

        Set(ByVal Value As Single)

            ' Anchors the left edge, placing the right corners relative to the current Left.
            mobjVerts(VertexIndex.TopRight).X = mobjVerts(VertexIndex.TopLeft).X + Value
            mobjVerts(VertexIndex.BottomRight).X = mobjVerts(VertexIndex.BottomLeft).X + Value
        End Set

    End Property

#End Region

    Public ReadOnly Property Vertexes(ByVal Index As VertexIndex) As CustomVertex.TransformedColoredTextured Implements IGUI.Vertexes
        Get
            ' Returns a copy of the vertex structure, so changing the result does not alter the
            ' quad; SetVertexData does that.
            Return mobjVerts(Index)
        End Get
    End Property

    Public ReadOnly Property Vertexes() As CustomVertex.TransformedColoredTextured()
        Get
            ' Returns the array itself, so edits made through it change what Render draws.
            Return mobjVerts
        End Get
    End Property

    ''' <summary>
    ''' Renders the control
    ''' </summary>
    Public Overridable Sub Render(ByVal Device As Device,
                                  Optional ByVal RenderChildren As Boolean = True) Implements IGUI.Render

        Dim i As Integer

        ' Clears all eight texture stages so a texture left bound by earlier drawing is not
        ' applied to this quad.
        Device.SetTexture(0, Nothing)
        Device.SetTexture(1, Nothing)
        Device.SetTexture(2, Nothing)
        Device.SetTexture(3, Nothing)
        Device.SetTexture(4, Nothing)
        Device.SetTexture(5, Nothing)
        Device.SetTexture(6, Nothing)
        Device.SetTexture(7, Nothing)

        ' Two triangles built from the four vertices in array order cover the quad.
        Device.DrawUserPrimitives(PrimitiveType.TriangleStrip, 2, mobjVerts)

        If RenderChildren = True Then

            ' Children draw after their parent, so they appear on top of it, and each recurses
            ' into its own children; an empty collection reports a Count of 0, so the loop does
            ' not run.
            For i = 0 To mobjChildren.Count - 1

                If mobjChildren.Item(i) IsNot Nothing Then mobjChildren.Item(i).Render(Device, RenderChildren)

            Next

        End If


    End Sub

    Public Sub SetVertexData(ByVal Index As VertexIndex,
                             ByVal V As CustomVertex.TransformedColoredTextured)

        mobjVerts(Index) = V

    End Sub

    Public Sub SetVertexData(ByVal Index As VertexIndex,
                             ByVal TextureCords As Vector2)

        mobjVerts(Index).Tu = TextureCords.X
        mobjVerts(Index).Tv = TextureCords.Y

    End Sub

    Public Sub SetVertexData(ByVal Index As VertexIndex,
                             ByVal Tu As Single,
                             ByVal Tv As Single)

        mobjVerts(Index).Tu = Tu
        mobjVerts(Index).Tv = Tv

    End Sub

    Public Sub SetVertexData(ByVal RHW As Single)

        mobjVerts(VertexIndex.TopLeft).Rhw = RHW
        mobjVerts(VertexIndex.TopRight).Rhw = RHW
        mobjVerts(VertexIndex.BottomLeft).Rhw = RHW
        mobjVerts(VertexIndex.BottomRight).Rhw = RHW

    End Sub

    Public Sub SetVertexData(ByVal Index As VertexIndex,
                             ByVal RHW As Single)

        mobjVerts(Index).Rhw = RHW

    End Sub

    Public Sub SetVertexData(ByVal Color As Color)

        mobjVerts(VertexIndex.TopLeft).Color = Color.ToArgb
        mobjVerts(VertexIndex.TopRight).Color = Color.ToArgb
        mobjVerts(VertexIndex.BottomLeft).Color = Color.ToArgb
        mobjVerts(VertexIndex.BottomRight).Color = Color.ToArgb

    End Sub

    Public Sub SetVertexData(ByVal Index As VertexIndex,
                             ByVal Color As Color)

        mobjVerts(Index).Color = Color.ToArgb

    End Sub

    Public Sub SetVertexData(ByVal Bounds As Rectangle)

        ' Left and Top are set before Width and Height because the size setters measure from the
        ' current left and top edges; the reverse order would put the right and bottom edges at
        ' the old position plus the new size.
        Left = Bounds.Left
        Top = Bounds.Top
        Width = Bounds.Width
        Height = Bounds.Height

    End Sub

    Public Sub SetVertexData(ByVal Location As Point)

        ' Moves only the left and top edges, so the size changes by the shift, as the Left and Top
        ' setters do.
        Left = Location.X
        Top = Location.Y

    End Sub

    Public Sub SetVertexData(ByVal Size As Size)

        Width = Size.Width
        Height = Size.Height

    End Sub

    Public Sub SetVertexData(ByVal Location As Point,
                             ByVal Size As Size)

        Left = Location.X
        Top = Location.Y
        Width = Size.Width
        Height = Size.Height

    End Sub

End Class

End Namespace
