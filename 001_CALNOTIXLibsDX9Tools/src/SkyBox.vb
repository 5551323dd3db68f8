Imports Microsoft.DirectX.Direct3D

''' <summary>
''' Represents a skybox for a scene
''' </summary>
''' <remarks></remarks>
Public Class SkyBox
	''' <summary>
	''' Size is the full edge length of the cube; BuildBox places corners at plus or minus half of
	''' it, e.g. Size 10 gives corners at -5 and +5.
	''' </summary>
	Private msngSize As Single
	Private mobjCenter As Microsoft.DirectX.Vector3
	''' <summary>
	''' Clear resets only slots 0 to 5, one per face.
	''' </summary>
	Private mobjTextures(6) As Microsoft.DirectX.Direct3D.Texture
	Private mobjTextureIndexes(6) As Integer
	Private mblnUseTextureIndexes As Boolean = True

	''' <summary>
	''' Loops thru each face of the skybox and renders accordingly.
	''' </summary>
	''' <param name="Dev">The active device, used for the scene.</param>
	''' <param name="Verts">The verticies for the skybox, built by calling BuildBox().</param>
	''' <param name="TextureCollection">(Optional) The textures that TextureIndexes point into when UseTextureIIndexes is set.</param>
	''' <remarks>Each face's texture is set on stage 0 before it is drawn.</remarks>
	Public Sub Render(ByVal [Dev] As Microsoft.DirectX.Direct3D.Device, _
	  ByVal Verts() As Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured, _
	  Optional ByVal TextureCollection As Collections.SimpleTextureCollection = Nothing)

		Dim a As Integer
		Dim Face(3) As Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured
		' The faces in BuildBox's order.
		Dim Faces() As CubeMapFace = {CubeMapFace.NegativeZ, CubeMapFace.PositiveZ, CubeMapFace.NegativeX, _
		  CubeMapFace.PositiveX, CubeMapFace.PositiveY, CubeMapFace.NegativeY}

		' Each face reads four consecutive vertices starting at a * 4, so Verts needs at least 24
		' entries, e.g. face 5 starts at index 20.
		For a = 0 To 5
			' Two triangles per strip: four vertices in strip order make one square face.
			Array.Copy(Verts, a * 4, Face, 0, 4)
			If mblnUseTextureIndexes = False Then
				[Dev].SetTexture(0, mobjTextures(Faces(a)))
			ElseIf (mobjTextureIndexes(Faces(a)) <> -1) And (TextureCollection IsNot Nothing) Then
				[Dev].SetTexture(0, TextureCollection(mobjTextureIndexes(Faces(a))))
			Else
				' An index of -1, or no collection, means no texture.
				[Dev].SetTexture(0, Nothing)
			End If
			[Dev].DrawUserPrimitives( _
			  Microsoft.DirectX.Direct3D.PrimitiveType.TriangleStrip, 2, Face)
		Next

	End Sub

	''' <summary>
	''' Constructs the vertex data used to build the appropriate vertexbuffer.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function BuildBox() As Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured()

		' Six faces of four vertices each, every face in triangle-strip order and counter-clockwise
		' seen from the centre: -z, +z, -x, +x, +y, -y (CubeMapFace NegativeZ, PositiveZ, NegativeX,
		' PositiveX, PositiveY, NegativeY), the order Render draws and textures them in.
		Dim ar(23) As Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured
		Dim sngA As Single
		Dim intA, intO, intU As Integer

		'sky box vertices
		sngA = msngSize / 2

		'-z face
		ar(0) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, -sngA, -sngA, 1, 1)
		' All four corners lie at z = -half size. Texture u runs opposite to x and v runs opposite
		' to y, so (-x, +y) maps to u 1, v 0.
		ar(1) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, +sngA, -sngA, 1, 0)
		ar(2) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, -sngA, -sngA, 0, 1)
		ar(3) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, +sngA, -sngA, 0, 0)

		'+z face
		ar(4) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, -sngA, +sngA, 0, 1)
		ar(5) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, -sngA, +sngA, 1, 1)
		ar(6) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, +sngA, +sngA, 0, 0)
		ar(7) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, +sngA, +sngA, 1, 0)

		'-x face
		ar(8) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, -sngA, -sngA, 0, 1)
		ar(9) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, -sngA, +sngA, 1, 1)
		ar(10) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, +sngA, -sngA, 0, 0)
		ar(11) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, +sngA, +sngA, 1, 0)

		'+x face
		ar(12) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, -sngA, +sngA, 0, 1)
		ar(13) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, -sngA, -sngA, 1, 1)
		ar(14) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, +sngA, +sngA, 0, 0)
		ar(15) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, +sngA, -sngA, 1, 0)

		'+y face
		ar(16) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, +sngA, -sngA, 0, 1)
		ar(17) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, +sngA, -sngA, 1, 1)
		ar(18) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, +sngA, +sngA, 0, 0)
		ar(19) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, +sngA, +sngA, 1, 0)

		'-y face
		ar(20) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, -sngA, -sngA, 0, 1)
		ar(21) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, -sngA, -sngA, 1, 1)
		ar(22) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(-sngA, -sngA, +sngA, 0, 0)
		ar(23) = New Microsoft.DirectX.Direct3D.CustomVertex.PositionTextured(+sngA, -sngA, +sngA, 1, 0)

        ' The Center offset is added here, so the box surrounds Center rather than the origin;
        ' e.g. Center (0, 2, 0) and Size 10 put the upper corners at y = 7.
        For intA = ar.GetLowerBound(0) To ar.GetUpperBound(0)
            ar(intA).SetPosition(Microsoft.DirectX.Vector3.Add(ar(intA).GetPosition(), mobjCenter))
        Next

        Return ar

    End Function

#Region " Props "

    ''' <summary>
    ''' Retrieves or sets the size of the SkyBox's cube sides
    ''' </summary>
    ''' <value></value>
    ''' <returns>Single</returns>
    ''' <remarks>The surface area is determined  is determined by (6 * Size ^ 2)</remarks>
    Public Property [Size]() As Single
        Get
            Return msngSize
        End Get
        Set(ByVal Value As Single)
            ' There is no range check. Vertices already built keep the old size until BuildBox is
            ' called again.
            msngSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Retrieves or sets the location for the skybox
    ''' </summary>
    ''' <value></value>
    ''' <returns>Microsoft.DirectX.Vector3</returns>
    ''' <remarks></remarks>
    Public Property Center() As Microsoft.DirectX.Vector3
        Get
            Return mobjCenter
        End Get
        Set(ByVal Value As Microsoft.DirectX.Vector3)
            ' Center is only used by BuildBox, so a change takes effect on the next build.
            mobjCenter = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether the SkyBox should sue the texture
    ''' Indexes when Rendering the Sky.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Public Property UseTextureIIndexes() As Boolean
        Get
            Return mblnUseTextureIndexes
        End Get
        Set(ByVal Value As Boolean)
            mblnUseTextureIndexes = Value
        End Set
    End Property

#Region " Face Properties "

    ''' <summary>
    ''' Gets or sets the specified facing's texture
    ''' </summary>
    ''' <param name="Index">The index of texture to be referenced.</param>
    ''' <value></value>
    ''' <returns>Microsoft.DirectX.Direct3D.Texture</returns>
    ''' <remarks></remarks>
    Public Property Textures( _
      ByVal Index As Microsoft.DirectX.Direct3D.CubeMapFace) As Microsoft.DirectX.Direct3D.Texture

        Get
            ' The CubeMapFace value is used directly as the array index; a value outside 0 to 6
            ' throws IndexOutOfRangeException.
            Return mobjTextures(Index)
        End Get

        Set(ByVal Value As Microsoft.DirectX.Direct3D.Texture)
            mobjTextures(Index) = Value
        End Set

    End Property

    ''' <summary>
    ''' Gets or sets the specified facing's texture's index.
    ''' </summary>
    ''' <param name="Index">The index of texture to be referenced.</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Default Public Property TextureIndexes(ByVal Index As Microsoft.DirectX.Direct3D.CubeMapFace) As Integer

		Get
			' After Clear, every face reads -1 here until an index is assigned.
			Return mobjTextureIndexes(Index)
		End Get

		Set(ByVal Value As Integer)
			mobjTextureIndexes(Index) = Value
		End Set

	End Property

#End Region

#End Region

    ''' <summary>
    ''' Creates a new skybox instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        'sets everything to nothing, names it, as well as any other required 
        'general member initialization.
        Clear()

    End Sub

    Public Sub New(ByVal Size As Single)
        ' Chains to the parameterless constructor so Clear resets the faces before Size is set.
        Me.New()
        Me.Size = Size
    End Sub

    Public Sub New(ByVal Center As Microsoft.DirectX.Vector3)
        Me.New()
        Size = Size
        Me.Center = Center
    End Sub

    Public Sub New(ByVal Center As Microsoft.DirectX.Vector3, ByVal Size As Single)
        Me.New()

        Me.Size = Size
        Me.Center = Center
    End Sub

    ''' <summary>
    ''' Returns the SkyBox to default values.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()

        Try

            'get rid of textures and default values
            Dim a As Integer
            For a = 0 To 5
                mobjTextures(a) = Nothing
                ' -1 marks a face with no texture index.
                mobjTextureIndexes(a) = -1
            Next

        Catch ex As Exception
            'trap error

        End Try

    End Sub

End Class
