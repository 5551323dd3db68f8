''' <summary>
''' Represents a collection of materials and texture indexes
''' </summary>
''' <remarks></remarks>
Public Class MaterialTextureCombo

	Public Material As Microsoft.DirectX.Direct3D.Material
	''' <summary>
	''' There are 8 slots, indexes 0 to 7; any other index throws IndexOutOfRangeException.
	''' </summary>
	Private mintTextures(7) As Integer

	''' <summary>
	''' Gets or sets the texture index for the specified stage
	''' </summary>
	Default Public Property Textures( _
	  ByVal Index As TextureStage) As Integer

		Get
			Return Me.mintTextures(Index)
		End Get

		Set(ByVal Value As Integer)
			mintTextures(Index) = Value
		End Set

	End Property

	''' <summary>
	''' Gets or sets the texture index for the specified stage
	''' </summary>
	Default Public Property Textures(ByVal Index As Integer) As Integer
		Get
			' The Integer overload lets callers loop over stages 0 to 7 without casting to
			' TextureStage.
			Return Me.mintTextures(Index)
		End Get
		Set(ByVal Value As Integer)
			mintTextures(Index) = Value
		End Set
	End Property

	''' <summary>
	''' Creates a new MatarialTextureCombo, appropriately initialized.
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
        ' Every instance goes through RemoveTextureIndexes on creation, so new slots start in the
        ' same state.
        GeneralHelpers.RemoveTextureIndexes(Me)
	End Sub

End Class
