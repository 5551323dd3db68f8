''' <summary>
''' Represents a collection of information needed to draw a mesh.
''' </summary>
''' <remarks></remarks>
Public Class MeshEx

    '//-----------------------------------------------------------------------------
    '// Name: class MeshEx
    '// Desc: Wrapper class for a D3DX mesh object. 
    '//-----------------------------------------------------------------------------

    Protected mtypMaterials() As MaterialTextureCombo
	''' <summary>
	''' This only changes in SetMaterialCount, so it equals mtypMaterials.Length after each
	''' successful call.
	''' </summary>
	Protected mintMaterialCount As Integer
	''' <summary>
	''' This stays Nothing after the parameterless constructor until the Mesh property is set.
	''' </summary>
	Protected mobjMesh As Microsoft.DirectX.Direct3D.Mesh

#Region " Constructors "

	''' <summary>
	''' Constructs a new mesh based on the values passed in.
	''' </summary>
	''' <param name="Numfaces">The number of faces in the mesh</param>
	''' <param name="Numverts">The number of verticies in the mesh</param>
	''' <param name="Options">The options to use when rendering the mesh</param>
	''' <param name="VertexFormat">The vertex format</param>
	''' <param name="Device">The device to associate with the mesh</param>
	''' <remarks>This constructor passes its parameter through to the underlying System.Direct3D.Mesh's
	''' constructor of the same structure</remarks>
	Public Sub New(ByVal [Numfaces] As Integer, _
	    ByVal [Numverts] As Integer, _
	    ByVal [Options] As Microsoft.DirectX.Direct3D.MeshFlags, _
	    ByVal [VertexFormat] As Microsoft.DirectX.Direct3D.VertexFormats, _
	    ByVal [Device] As Microsoft.DirectX.Direct3D.Device)

		' No material slots are allocated here. Call SetMaterialCount before any GetMaterial or
		' SetMaterial, or the Nothing array throws NullReferenceException.
		mobjMesh = New Microsoft.DirectX.Direct3D.Mesh(Numfaces, Numverts, [Options], [VertexFormat], [Device])

	End Sub

	''' <summary>
	''' Constructs a new mesh based on the values passed in.
	''' </summary>
	''' <param name="Numfaces">The number of faces in the mesh</param>
	''' <param name="Numverts">The number of verticies in the mesh</param>
	''' <param name="Options">The options to use when rendering the mesh</param>
	''' <param name="Declaration">The stream containing the declaration</param>
	''' <param name="Device">The device to associate with the mesh</param>
	''' <remarks>This constructor passes its parameter through to the underlying System.Direct3D.Mesh's
	''' constructor of the same structure</remarks>
	Public Sub New(ByVal [Numfaces] As Integer, _
	    ByVal [Numverts] As Integer, _
	    ByVal [Options] As Microsoft.DirectX.Direct3D.MeshFlags, _
	    ByVal [Declaration] As Microsoft.DirectX.Direct3D.GraphicsStream, _
	    ByVal [Device] As Microsoft.DirectX.Direct3D.Device)

		'Mesh construction
		Me.mobjMesh = New Microsoft.DirectX.Direct3D.Mesh([Numfaces], [Numverts], [Options], [Declaration], [Device])

	End Sub

	''' <summary>
	''' Constructs a new mesh based on the values passed in.
	''' </summary>
	''' <param name="Numfaces">The number of faces in the mesh</param>
	''' <param name="Numverts">The number of verticies in the mesh</param>
	''' <param name="Options">The options to use when rendering the mesh</param>
	''' <param name="Declaration">The vertex elements of the declaration</param>
	''' <param name="Device">The device to associate with the mesh</param>
	''' <remarks>This constructor passes its parameter through to the underlying System.Direct3D.Mesh's
	''' constructor of the same structure</remarks>
	Public Sub New(ByVal [Numfaces] As Integer, _
	    ByVal [Numverts] As Integer, _
	    ByVal [Options] As Microsoft.DirectX.Direct3D.MeshFlags, _
	    ByVal [Declaration] As Microsoft.DirectX.Direct3D.VertexElement(), _
	    ByVal [Device] As Microsoft.DirectX.Direct3D.Device)

		'Mesh construction
		mobjMesh = New Microsoft.DirectX.Direct3D.Mesh([Numfaces], [Numverts], [Options], [Declaration], [Device])

	End Sub

	''' <summary>
	''' Constructs a new mesh based on the values passed in.
	''' </summary>
	''' <param name="Mesh">The D3DX mesh object to be wraped by the MeshEx instance.</param>
	''' <remarks>This constructor accepts a D3DX mesh to Wrap in a MeshEx instance</remarks>
	Public Sub New(ByVal [Mesh] As Microsoft.DirectX.Direct3D.Mesh)

		'Mesh construction
        mobjMesh = [Mesh]

    End Sub

    Public Sub New()

    End Sub

#End Region

#Region " Materials Methods "

    ''' <summary>
    ''' returns the specific index in the MaterialTextureCombo array.
    ''' </summary>
    ''' <param name="Index">The index of the material to be accessed</param>
    ''' <returns>a MaterialTexturePair </returns>
    ''' <remarks></remarks>
	Public Function GetMaterial(ByVal [Index] As Integer) As MaterialTextureCombo

		' MaterialTextureCombo is a class, so this returns the stored object itself, and edits
		' made through it change this slot. Index must be 0 to MaterialCount - 1.
		Return Me.mtypMaterials(Index)

	End Function

	''' <summary>
	''' Sets the desired material to a new material
	''' </summary>
	''' <param name="Mat">The new material to set the index to</param>
	''' <param name="Index">The index to use</param>
	Public Sub SetMaterial(ByVal [Index] As Integer, _
	  ByVal Mat As Microsoft.DirectX.Direct3D.Material)

		' This writes into the existing combo, so the slot must not be Nothing.
		Me.mtypMaterials(Index).Material = Mat

	End Sub

	''' <summary>
	''' Sets the desired texture index to a new texture index
	''' </summary>
	''' <param name="Index">The index to use</param>
	''' <param name="Texture">The stage to set</param>
	''' <param name="TextureIndex">The new texture index</param>
	Public Sub SetMaterial(ByVal [Index] As Integer, _
	  ByVal [Texture] As TextureStage, ByVal TextureIndex As Integer)

		' The combo's default property selects the stage; other stages and the material stay as
		' they were.
		mtypMaterials(Index)([Texture]) = TextureIndex

	End Sub

	''' <summary>
	''' Sets a material index to a new Material pair
	''' </summary>
	''' <param name="Index">The index to use</param>
	''' <param name="Mat">The material to set for the new index</param>
	''' <param name="Texture">The texture stage to set</param>
	''' <param name="TextureIndex">The new texture index</param>
	Public Sub SetMaterial(ByVal [Index] As Integer, _
	  ByVal Mat As Microsoft.DirectX.Direct3D.Material, _
	  ByVal [Texture] As TextureStage, ByVal TextureIndex As Integer)

        mtypMaterials(Index).Material = Mat
        mtypMaterials(Index)(texture) = TextureIndex

    End Sub

    ''' <summary>
    ''' Sets a material index to a new Material pair
    ''' </summary>
    ''' <param name="Index">The index to use</param>
    ''' <param name="Mat">the material/texture array to assign to this slot of materials.</param>
    ''' <remarks></remarks>
    Public Sub SetMaterial(ByVal [Index] As Integer, ByVal Mat As MaterialTextureCombo)

		' This stores the reference, not a copy, so later changes to Mat show through. Passing
		' Nothing leaves an empty slot that the other SetMaterial overloads cannot write into.
		mtypMaterials(Index) = Mat

	End Sub

#End Region

#Region " Props "

	''' <summary>
	''' Returns the material count by returning the number of entries in the materials array
	''' </summary>
	Public ReadOnly Property MaterialCount() As Integer

		Get
			Return Me.mintMaterialCount
		End Get

	End Property

	''' <summary>
	''' Resizes the internal material array
	''' </summary>
	''' <param name="Count">The new number of materials</param>
	''' <param name="Preserve">
	'''   Optional If TRUE, the old material values are preserved ELSE the materials array
	'''   is cleared and recreated
	''' </param>
	Public Sub SetMaterialCount(ByVal Count As Integer, _
	  Optional ByVal Preserve As Boolean = True)

		Dim a, intOldCount As Integer

		'check validity
		If Count < 1 Then
			' The check runs before any change, so on failure the existing array and count are
			' left intact.
			Throw New ArgumentOutOfRangeException( _
			  "Count", Count, "Count must be a value of 1 or heigher.")
		End If

		'is preserve option wanted?
		If Preserve Then
			' On the first call there is no array, so every slot counts as new.
			If mtypMaterials Is Nothing Then
				intOldCount = 0
			Else
				intOldCount = mtypMaterials.Length
			End If

			'Yes.  Preserve the old values, add slots for new ones.
			ReDim Preserve mtypMaterials(Count - 1)

			'There are new materials, add them.
			'We're avoiding using the + one syntax so we can reuse the new 
			'array sizing code up above for clarity.
			For a = intOldCount To mtypMaterials.Length - 1
				' ReDim Preserve leaves the added elements as Nothing, so each one gets a fresh
				' combo. For example, 3 old slots and Count 5 keep slots 0 to 2 and create slots 3
				' and 4. Shrinking drops the trailing slots.
				mtypMaterials(a) = New MaterialTextureCombo
				GeneralHelpers.RemoveTextureIndexes(mtypMaterials(a))
			Next
		Else
			'No.  Toss the current array, add a new one.
			ReDim mtypMaterials(Count - 1)
			' Every previous combo is discarded, including any references callers still hold from
			' GetMaterial.
			For a = 0 To mtypMaterials.Length - 1
				mtypMaterials(a) = New MaterialTextureCombo
				GeneralHelpers.RemoveTextureIndexes(mtypMaterials(a))
            Next
        End If

        ' This is set only after the array has been resized, so MaterialCount never exceeds the
        ' real length.
        mintMaterialCount = Count

    End Sub

#End Region

#Region " Shared Methods "

    Public Shared Function LoadMesh(ByVal [Filename] As String, _
      ByVal Dev As Microsoft.DirectX.Direct3D.Device, _
      ByRef Textures As Collections.SimpleTextureCollection, _
      Optional ByVal [MeshFlags] As Microsoft.DirectX.Direct3D.MeshFlags = _
      Microsoft.DirectX.Direct3D.MeshFlags.Managed) As MeshEx

        ' Textures is ByRef, so the callee may replace the caller's collection variable.
        Return GeoHelpers.LoadMesh([Filename], Dev, Textures, [MeshFlags])

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns/Sets the internal mesh object
    ''' </summary>
    Public Property Mesh() As Microsoft.DirectX.Direct3D.Mesh
        Get
            Return mobjMesh
        End Get
        Set(ByVal Value As Microsoft.DirectX.Direct3D.Mesh)
            ' Replacing the mesh leaves the material slots and count unchanged.
            mobjMesh = Value
        End Set
    End Property

#End Region

End Class
