Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports DX9EXT = Microsoft.DirectX.Direct3DX

''' <summary>
''' Shared helpers only. Texture-stage files hold one table, "Header", whose single row carries
''' "StageN" flags for stages 0 to 7 and per-stage values keyed "N:Name".
''' </summary>
Public Class GeneralHelpers
#Region "Viewport Related Functions"
	''' <summary>
	''' Quickly create a viewport structure.
	''' </summary>
	''' <param name="X">X</param>
	''' <param name="Y">Y</param>
	''' <param name="Width">Width</param>
	''' <param name="Height">Height</param>
	''' <param name="MinZ">MinZ</param>
	''' <param name="MaxZ">MaxZ</param>
	''' <returns>Microsoft.DirectX.Direct3D.Viewport</returns>
	''' <remarks>5.0.0</remarks>
	Public Shared Function CreateViewport(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal MinZ As Single, ByVal MaxZ As Single) As Direct3D.Viewport
		' No range or ordering checks are made. Every argument is copied into the structure as
		' given.
		Dim ret As New Direct3D.Viewport
		ret.X = X
		ret.Y = Y
		ret.Width = Width
		ret.Height = Height
		ret.MinZ = MinZ
		ret.MaxZ = MaxZ

		Return ret
	End Function
#End Region

#Region "Texture State Functions"
	''' <summary>
	''' Save all texture stages to an INI file.
	''' </summary>
	''' <param name="File">INI file</param>
	''' <param name="States">Target States</param>
	''' <remarks>5.0.0</remarks>
	Public Shared Sub SaveTextureStates(ByVal File As String, ByVal States As TextureStates)
		' The file is deleted first so that the first SetINIData call creates a fresh document.
		' Then no keys from an earlier save survive.
		If IO.File.Exists(File) Then IO.File.Delete(File)
		Dim x As Integer
		' Stages are fixed at 0 to 7, matching the eight texture stages used in
		' RenderMeshBruteForce. Every stage is flagged True and written.
		For x = 0 To 7
			SetINIData(File, "Header", "Stage" & x.ToString, "True")
			PrivateSaveTextureState(File, x, States.TextureState(x))
		Next
	End Sub

	''' <summary>
	''' Save a texture state to a INI file.
	''' </summary>
	''' <param name="File">INI file</param>
	''' <param name="Stage">Texture stage</param>
	''' <param name="State">Target State</param>
	''' <remarks>5.0.0</remarks>
	Public Shared Sub SaveTextureState(ByVal File As String, ByVal Stage As Integer, ByVal State As TextureState)
		' The file is rebuilt from scratch, so saving one stage drops any other stage saved there
		' before.
		If IO.File.Exists(File) Then IO.File.Delete(File)
		Dim x As Integer
		' All eight flags are written so LoadTextureState finds a definite True or False for every
		' stage. Only the chosen stage is True.
		For x = 0 To 7
			If Stage = x Then
				SetINIData(File, "Header", "Stage" & x.ToString, "True")
			Else
				SetINIData(File, "Header", "Stage" & x.ToString, "False")
			End If
		Next

		' Stage is not range-checked here. A value outside 0 to 7 is written under its own keys,
		' but no flag for it is True.
		PrivateSaveTextureState(File, Stage, State)
	End Sub

	''' <summary>
	''' Load the specified state from an INI file.
	''' </summary>
	''' <param name="File">INI file</param>
	''' <returns>Microsoft.DirectX.Direct3D.TextureState</returns>
	''' <remarks>5.0.0</remarks>
	''' <param name="Stage">Stage to load</param>
	Public Shared Function LoadTextureState(ByVal File As String, ByVal Stage As Integer) As TextureState
		Dim ret As New TextureState
		Dim A, R, G, B As Integer

		' Only a stage flagged True is read. Any other stage returns Nothing instead of a partly
		' filled state.
		If CType(GetINIData(File, "Header", "Stage" & Stage.ToString), System.Boolean) = False Then
			Return Nothing
		Else
			' Keys must match the "N:Name" format written by PrivateSaveTextureState. Enumerations
			' come back from their Int32 form.
			ret.AlphaArgument0 = CType(GetINIData(File, "Header", Stage.ToString & ":AlphaArgument0"), System.Int32)
			ret.AlphaArgument1 = CType(GetINIData(File, "Header", Stage.ToString & ":AlphaArgument1"), System.Int32)
			ret.AlphaArgument2 = CType(GetINIData(File, "Header", Stage.ToString & ":AlphaArgument2"), System.Int32)
			ret.AlphaOperation = CType(GetINIData(File, "Header", Stage.ToString & ":AlphaOperation"), System.Int32)
			ret.BumpEnvironmentLuminanceOffset = CType(GetINIData(File, "Header", Stage.ToString & ":BumpEnvironmentLuminanceOffset"), System.Single)
			ret.BumpEnvironmentLuminanceScale = CType(GetINIData(File, "Header", Stage.ToString & ":BumpEnvironmentLuminanceScale"), System.Single)
			ret.BumpEnvironmentMaterial00 = CType(GetINIData(File, "Header", Stage.ToString & ":BumpEnvironmentMaterial00"), System.Single)
			ret.BumpEnvironmentMaterial01 = CType(GetINIData(File, "Header", Stage.ToString & ":BumpEnvironmentMaterial01"), System.Single)
			ret.BumpEnvironmentMaterial10 = CType(GetINIData(File, "Header", Stage.ToString & ":BumpEnvironmentMaterial10"), System.Single)
			ret.BumpEnvironmentMaterial11 = CType(GetINIData(File, "Header", Stage.ToString & ":BumpEnvironmentMaterial11"), System.Single)
			ret.ColorArgument0 = CType(GetINIData(File, "Header", Stage.ToString & ":ColorArgument0"), System.Int32)
			ret.ColorArgument1 = CType(GetINIData(File, "Header", Stage.ToString & ":ColorArgument1"), System.Int32)
			ret.ColorArgument2 = CType(GetINIData(File, "Header", Stage.ToString & ":ColorArgument2"), System.Int32)
			ret.ColorOperation = CType(GetINIData(File, "Header", Stage.ToString & ":ColorOperation"), System.Int32)
			' The constant color is stored as four separate channels. Color.FromArgb rejects any
			' channel outside 0 to 255.
			A = CType(GetINIData(File, "Header", Stage.ToString & ":ConstantColorA"), System.Int32)
			R = CType(GetINIData(File, "Header", Stage.ToString & ":ConstantColorR"), System.Int32)
			G = CType(GetINIData(File, "Header", Stage.ToString & ":ConstantColorG"), System.Int32)
			B = CType(GetINIData(File, "Header", Stage.ToString & ":ConstantColorB"), System.Int32)
			ret.ConstantColor = Color.FromArgb(A, R, G, B)
			ret.ResultArgument = CType(GetINIData(File, "Header", Stage.ToString & ":ResultArgument"), System.Int32)
			ret.TextureCoordinateIndex = CType(GetINIData(File, "Header", Stage.ToString & ":TextureCoordinateIndex"), System.Int32)
			ret.TextureTransform = CType(GetINIData(File, "Header", Stage.ToString & ":TextureTransform"), System.Int32)
			Return ret
		End If
	End Function
#End Region

#Region "Mesh Rendering"

	''' <summary>
	''' Render an IMeshEx file with NO optimization!
	''' </summary>
	''' <param name="Item"></param>
	''' <param name="Textures"></param>
	''' <remarks>5.0.0</remarks>
	Public Shared Sub RenderMeshBruteForce(ByVal Item As MeshEx, ByVal Textures As Collections.SimpleTextureCollection)
		' Each material index is drawn as the subset with the same index, so subset x must use
		' material x.
		Dim M As MaterialTextureCombo
		Dim x, y As Integer
		With Item
			For x = 0 To .MaterialCount - 1
				M = .GetMaterial(x)
				' Material and textures are set before each DrawSubset, because device state
				' carries over from the previous subset.
				Item.Mesh.Device.Material = M.Material
				For y = 0 To 7
					' A texture index of -1 means no texture. When Textures is Nothing, every
					' stage is cleared.
					If (M(y) <> -1) And (Textures IsNot Nothing) Then
						Item.Mesh.Device.SetTexture(y, Textures.Item(M(y)))
					Else
						' The stage is cleared explicitly so a texture left by the previous subset
						' is not drawn on this one.
						Item.Mesh.Device.SetTexture(y, Nothing)
					End If
				Next
				.Mesh.DrawSubset(x)
			Next
		End With
	End Sub

	''' <summary>
	''' Sets all eight texture indexes to -1, which RenderMeshBruteForce treats as "no texture" for
	''' that stage.
	''' </summary>
	Public Shared Sub RemoveTextureIndexes(ByVal Mat As MaterialTextureCombo)
		With Mat
			.Textures(TextureStage.Base) = -1
			.Textures(TextureStage.Bump) = -1
			.Textures(TextureStage.Environment) = -1
			.Textures(TextureStage.Texture3) = -1
			.Textures(TextureStage.Texture4) = -1
			.Textures(TextureStage.Texture5) = -1
			.Textures(TextureStage.Texture6) = -1
			.Textures(TextureStage.Texture7) = -1
		End With
	End Sub
#End Region

#Region "UV MATH"
	''' <summary>
	''' Corners are returned as left-bottom, left-top, right-bottom, right-top. For example, a
	''' 256x128 image with rectangle (64,32)-(128,96) gives (0.25,0.75), (0.25,0.25), (0.5,0.75),
	''' (0.5,0.25).
	''' </summary>
	Public Shared Function UVFromRectangle(ByVal ImageWidth As Single, ByVal ImageHeight As Single, ByVal Left As Single, ByVal Top As Single, ByVal Right As Single, ByVal Bottom As Single) As Vector2()
		Dim ret(3) As Vector2
		ret(0) = UVFromPoint(ImageWidth, ImageHeight, Left, Bottom)
		ret(2) = UVFromPoint(ImageWidth, ImageHeight, Right, Bottom)
		ret(1) = UVFromPoint(ImageWidth, ImageHeight, Left, Top)
		ret(3) = UVFromPoint(ImageWidth, ImageHeight, Right, Top)
		Return ret
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageWidth As Integer, ByVal ImageHeight As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer) As Vector2()
		' The size is wrapped in a SizeF so the call goes to a different overload rather than back
		' into this one.
		Dim t As New SizeF(ImageWidth, ImageHeight)
		Return UVFromRectangle(t, Left, Top, Right, Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal Left As Single, ByVal Top As Single, ByVal Right As Single, ByVal Bottom As Single) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Left, Top, Right, Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As System.Drawing.SizeF, ByVal Left As Single, ByVal Top As Single, ByVal Right As Single, ByVal Bottom As Single) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Left, Top, Right, Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Left, Top, Right, Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Left, Top, Right, Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal R As Rectangle) As Vector2()
		' Right and Bottom equal Left+Width and Top+Height, so the far edges map to the pixel just
		' past the rectangle.
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, R.Left, R.Top, R.Right, R.Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal R As Rectangle) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, R.Left, R.Top, R.Right, R.Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal R As RectangleF) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, R.Left, R.Top, R.Right, R.Bottom)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal R As RectangleF) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, R.Left, R.Top, R.Right, R.Bottom)
	End Function
	''' <summary>
	''' Size is added to Location to give Right and Bottom. A negative size produces a mirrored
	''' rectangle.
	''' </summary>
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal Location As Point, ByVal Size As Size) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal Location As PointF, ByVal Size As Size) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal Location As Point, ByVal Size As SizeF) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As Size, ByVal Location As PointF, ByVal Size As SizeF) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal Location As Point, ByVal Size As Size) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal Location As PointF, ByVal Size As Size) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal Location As Point, ByVal Size As SizeF) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function
	Public Shared Function UVFromRectangle(ByVal ImageSize As SizeF, ByVal Location As PointF, ByVal Size As SizeF) As Vector2()
		Return UVFromRectangle(ImageSize.Width, ImageSize.Height, Location.X, Location.Y, Location.X + Size.Width, Location.Y + Size.Height)
	End Function

	''' <summary>
	''' Convert a local point to UV space.
	''' </summary>
	''' <param name="ImageWidth">Width of the texture</param>
	''' <param name="ImageHeight">Height of the texture</param>
	''' <param name="X">X position.</param>
	''' <param name="Y">Y position.</param>
	''' <returns>Vector2</returns>
	Public Shared Function UVFromPoint(ByVal ImageWidth As Single, ByVal ImageHeight As Single, ByVal X As Single, ByVal Y As Single) As Vector2
		Dim ret As Vector2
		' A zero coordinate gives 0 even when the image width is 0, where 0/0 would give NaN. A
		' non-zero X with zero width gives Infinity.
		If X = 0 Then ret.X = 0 Else ret.X = X / ImageWidth
		If Y = 0 Then ret.Y = 0 Else ret.Y = Y / ImageHeight
		Return ret
	End Function
	''' <summary>
	''' Convert a local point to UV space.
	''' </summary>
	''' <param name="ImageWidth">Width of the texture</param>
	''' <param name="ImageHeight">Height of the texture</param>
	''' <param name="X">X position.</param>
	''' <param name="Y">Y position.</param>
	''' <returns>Vector2</returns>
	Public Shared Function UVFromPoint(ByVal ImageWidth As Integer, ByVal ImageHeight As Integer, ByVal X As Integer, ByVal Y As Integer) As Vector2
		Dim ret As Vector2
		' VB "/" on integers produces a Double, so no truncation happens. For example, 64/256
		' gives 0.25, not 0.
		If X = 0 Then ret.X = 0 Else ret.X = X / ImageWidth
		If Y = 0 Then ret.Y = 0 Else ret.Y = Y / ImageHeight
		Return ret
	End Function

	''' <summary>
	''' Convert a local point to UV space.
	''' </summary>
	''' <param name="ImageSize">Image size</param>
	''' <param name="P">Point</param>
	''' <returns>Vector2</returns>
	Public Shared Function UVFromPoint(ByVal ImageSize As SizeF, ByVal P As PointF) As Vector2
		Return UVFromPoint(ImageSize.Width, ImageSize.Height, P.X, P.Y)
	End Function

	''' <summary>
	''' Convert a local point to UV space.
	''' </summary>
	''' <param name="ImageSize">Image size</param>
	''' <param name="P">Point</param>
	''' <returns>Vector2</returns>
	Public Shared Function UVFromPoint(ByVal ImageSize As Size, ByVal P As PointF) As Vector2
		Return UVFromPoint(ImageSize.Width, ImageSize.Height, P.X, P.Y)
	End Function


	''' <summary>
	''' Convert a local point to UV space.
	''' </summary>
	''' <param name="ImageSize">Image size</param>
	''' <param name="P">Point</param>
	''' <returns>Vector2</returns>
	Public Shared Function UVFromPoint(ByVal ImageSize As SizeF, ByVal P As Point) As Vector2
		Return UVFromPoint(ImageSize.Width, ImageSize.Height, P.X, P.Y)
	End Function

	''' <summary>
	''' Convert a local point to UV space.
	''' </summary>
	''' <param name="ImageSize">Image size</param>
	''' <param name="P">Point</param>
	''' <returns>Vector2</returns>
	Public Shared Function UVFromPoint(ByVal ImageSize As Size, ByVal P As Point) As Vector2
		Return UVFromPoint(ImageSize.Width, ImageSize.Height, P.X, P.Y)
	End Function

	''' <summary>
	''' Clamps each axis on its own, with the edges included. For example, V=(300,-5) in
	''' (0,0,256,128) gives (256,0). If Right is less than Left, the upper-bound check runs last and
	''' wins.
	''' </summary>
	Public Shared Function RestrictVector2(ByVal V As Vector2, ByVal R As RectangleF) As Vector2
		Dim ret As Vector2 = V
		If V.X < R.Left Then ret.X = R.Left
		If V.X > R.Right Then ret.X = R.Right
		If V.Y < R.Top Then ret.Y = R.Top
		If V.Y > R.Bottom Then ret.Y = R.Bottom
		Return ret
	End Function

	Public Shared Function RestrictVector2(ByVal V As Vector2, ByVal R As Rectangle) As Vector2
		Dim ret As Vector2 = V
		If V.X < R.Left Then ret.X = R.Left
		If V.X > R.Right Then ret.X = R.Right
		If V.Y < R.Top Then ret.Y = R.Top
		If V.Y > R.Bottom Then ret.Y = R.Bottom
		Return ret
	End Function

	''' <summary>
	''' The bounds are L to L+S on each axis, with both ends included.
	''' </summary>
	Public Shared Function RestrictVector2(ByVal V As Vector2, ByVal L As Point, ByVal S As Size) As Vector2
		Dim ret As Vector2 = V
		If V.X < L.X Then ret.X = L.X
		If V.X > L.X + S.Width Then ret.X = L.X + S.Width
		If V.Y < L.Y Then ret.Y = L.Y
		If V.Y > L.Y + S.Height Then ret.Y = L.Y + S.Height
		Return ret
	End Function

	Public Shared Function RestrictVector2(ByVal V As Vector2, ByVal L As PointF, ByVal S As Size) As Vector2
		Dim ret As Vector2 = V
		If V.X < L.X Then ret.X = L.X
		If V.X > L.X + S.Width Then ret.X = L.X + S.Width
		If V.Y < L.Y Then ret.Y = L.Y
		If V.Y > L.Y + S.Height Then ret.Y = L.Y + S.Height
		Return ret
	End Function

	Public Shared Function RestrictVector2(ByVal V As Vector2, ByVal L As Point, ByVal S As SizeF) As Vector2
		Dim ret As Vector2 = V
		If V.X < L.X Then ret.X = L.X
		If V.X > L.X + S.Width Then ret.X = L.X + S.Width
		If V.Y < L.Y Then ret.Y = L.Y
		If V.Y > L.Y + S.Height Then ret.Y = L.Y + S.Height
		Return ret
	End Function

	Public Shared Function RestrictVector2(ByVal V As Vector2, ByVal L As PointF, ByVal S As SizeF) As Vector2
		Dim ret As Vector2 = V
		If V.X < L.X Then ret.X = L.X
		If V.X > L.X + S.Width Then ret.X = L.X + S.Width
		If V.Y < L.Y Then ret.Y = L.Y
		If V.Y > L.Y + S.Height Then ret.Y = L.Y + S.Height
		Return ret
	End Function
#End Region

#Region "Matrix Stack Processing"

	''' <summary>
	''' Builds a single matrix from the MatrixStackCollection.
	''' </summary>
	''' <param name="Stack">Target MatrixStackCollection</param>
	''' <param name="InitialState">Initial Matrix</param>
	''' <returns>Matrix</returns>
	Public Shared Function BuildMatrixStack(ByVal Stack As Collections.MatrixStackCollection, ByVal InitialState As Matrix) As Matrix
		Dim x As Integer
		Dim ret As Matrix = Matrix.Identity
		' Stack must not be Nothing. An empty stack returns Identity and ignores InitialState.
		If Stack Is Nothing Then Throw New System.ArgumentNullException("Stack")
		If Stack.ActualCount = 0 Then
			Return ret
		End If

		' Operations are applied in stack order to the running result. Multiply is not
		' commutative, so reordering the stack changes the result.
		ret = InitialState

		With Stack
			For x = 0 To Stack.Count - 1
				' Null entries are skipped. An entry whose Function matches no Case leaves the
				' result unchanged.
				If Stack.Item(x) IsNot Nothing Then
					With Stack.Item(x)
						Select Case .Function
							Case MatrixFunction.Add
								ret = Matrix.Add(ret, .Matrix)
							Case MatrixFunction.Invert
								ret = Matrix.Invert(.Matrix)
							Case MatrixFunction.Multiply
								ret = Matrix.Multiply(ret, .Matrix)
							Case MatrixFunction.MultiplyTranspose
								ret = Matrix.MultiplyTranspose(ret, .Matrix)
							Case MatrixFunction.Subtract
								ret = Matrix.Subtract(ret, .Matrix)
						End Select
					End With
				End If
			Next
		End With

		Return ret
	End Function

	''' <summary>
	''' Builds a single matrix from the MatrixStackCollection.
	''' </summary>
	''' <param name="Stack">Target MatrixStackCollection</param>
	''' <returns>Matrix</returns>
	Public Shared Function BuildMatrixStack(ByVal Stack As Collections.MatrixStackCollection) As Matrix
		' Uses Identity as the starting matrix.
		Return BuildMatrixStack(Stack, Matrix.Identity)
	End Function
#End Region

#Region "Display Mode Functions"
	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Width">Width to check for.</param>
	''' <param name="Height">Height to check for.</param>
	''' <param name="Format">Color format to check for.</param>
	''' <returns>True or False.</returns>
	''' <remarks>If the mode is fullscreen, it can be determined safely that is will be "windowed" as well.</remarks>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Format As Direct3D.Format) As Boolean
		Dim thismode As Direct3D.DisplayMode
		' Uses Direct3D adapter enumeration. Only width, height and format are compared, so any
		' refresh rate matches.
		Dim a As Direct3D.AdapterInformation = Manager.Adapters(AdapterIndex)
		Dim EnumMode As System.Collections.IEnumerator
		EnumMode = a.SupportedDisplayModes(Format).GetEnumerator

		EnumMode.Reset()

		' Returns on the first match. An adapter with no modes in this format returns False.
		While EnumMode.MoveNext
			thismode = CType(EnumMode.Current, Direct3D.DisplayMode)
			If thismode.Format = Format And thismode.Width = Width And thismode.Height = Height Then
				Return True
			End If
		End While

		EnumMode = Nothing
		a = Nothing
		Return False
	End Function

	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Size">Size to check for.</param>
	''' <param name="Format">Color format to check for.</param>
	''' <returns>True or False.</returns>
	''' <remarks>If the mode is fullscreen, it can be determined safely that is will be "windowed" as well.</remarks>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Size As Size, ByVal Format As Direct3D.Format) As Boolean
		Return ModeAvailible(AdapterIndex, Size.Width, Size.Height, Format)
	End Function

	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Size">Size to check for.</param>
	''' <param name="Format">Color format to check for.</param>
	''' <returns>True or False.</returns>
	''' <remarks>If the mode is fullscreen, it can be determined safely that is will be "windowed" as well.</remarks>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Size As SizeF, ByVal Format As Direct3D.Format) As Boolean
		' CType and CInt to Int32 round to the nearest even value rather than truncating. So 799.5
		' gives 800 and 800.5 gives 800.
		Return ModeAvailible(AdapterIndex, CType(Size.Width, System.Int32), CInt(Size.Height), Format)
	End Function

	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Width">Width to check for.</param>
	''' <param name="Height">Height to check for.</param>
	''' <param name="BitDepth">Bits per pixel, either 16 or 32.</param>
	''' <returns>True or False.</returns>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal BitDepth As Integer) As Boolean
		' Only two formats are tried: 16 means R5G6B5 and 32 means X8R8G8B8. Other layouts at the
		' same depth are never checked.
		Select Case BitDepth
			Case 16
				Return ModeAvailible(AdapterIndex, Width, Height, Microsoft.DirectX.Direct3D.Format.R5G6B5)
			Case 32
				Return ModeAvailible(AdapterIndex, Width, Height, Microsoft.DirectX.Direct3D.Format.X8R8G8B8)
			Case Else
				Throw New System.ArgumentException("Bad value passed. Only 16 or 32 is acceptable.", "BitDepth")
		End Select
	End Function

	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Size">Size to check for.</param>
	''' <param name="BitDepth">Bits per pixel, either 16 or 32.</param>
	''' <returns>True or False.</returns>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Size As Size, ByVal BitDepth As Integer) As Boolean
		Select Case BitDepth
			Case 16
				Return ModeAvailible(AdapterIndex, Size.Width, Size.Height, Microsoft.DirectX.Direct3D.Format.R5G6B5)
			Case 32
				Return ModeAvailible(AdapterIndex, Size.Width, Size.Height, Microsoft.DirectX.Direct3D.Format.X8R8G8B8)
			Case Else
				Throw New System.ArgumentException("Bad value passed. Only 16 or 32 is acceptable.", "BitDepth")
		End Select
	End Function

	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Size">Size to check for.</param>
	''' <param name="BitDepth">Bits per pixel, either 16 or 32.</param>
	''' <returns>True or False.</returns>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Size As SizeF, ByVal BitDepth As Integer) As Boolean
		Select Case BitDepth
			Case 16
				' Rounds the size the same way as the SizeF overload that takes a Format.
				Return ModeAvailible(AdapterIndex, CType(Size.Width, System.Int32), CType(Size.Height, System.Int32), Microsoft.DirectX.Direct3D.Format.R5G6B5)
			Case 32
				Return ModeAvailible(AdapterIndex, CType(Size.Width, System.Int32), CType(Size.Height, System.Int32), Microsoft.DirectX.Direct3D.Format.X8R8G8B8)
			Case Else
				Throw New System.ArgumentException("Bad value passed. Only 16 or 32 is acceptable.", "BitDepth")
		End Select
	End Function
	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="AdapterIndex">Index of Adapter</param>
	''' <param name="Mode">Display Mode</param>
	''' <returns>True or False.</returns>
	Public Shared Function ModeAvailible(ByVal AdapterIndex As Integer, ByVal Mode As DisplayMode) As Boolean
		' The mode's refresh rate is not part of the check.
		Return ModeAvailible(AdapterIndex, Mode.Width, Mode.Height, Mode.Format)
	End Function
	''' <summary>
	''' Determine if the mode is available.
	''' </summary>
	''' <param name="Device">Target DirectDraw.Device</param>
	''' <param name="Width">Width</param>
	''' <param name="Height">Height</param>
	''' <param name="BitCount">Bit Count</param>
	''' <returns>True or False.</returns>
	Public Shared Function ModeAvailible(ByVal Device As Microsoft.DirectX.DirectDraw.Device, ByVal Width As Integer, ByVal Height As Integer, ByVal BitCount As Integer) As Boolean
		' DirectDraw path. It compares width, height and RGB bit count only, so any pixel layout
		' or refresh rate with that bit count matches.
		If Device Is Nothing Then Throw New Exceptions.DX9ToolsDDDeviceIsNothing
		Dim m As New DirectDraw.DisplayModesCollection(Device)
		Dim ddsd As DirectDraw.SurfaceDescription
		Dim pf As Microsoft.DirectX.DirectDraw.PixelFormat
		For Each ddsd In m
			If ddsd.Width = Width And ddsd.Height = Height Then
				pf = ddsd.PixelFormatStructure
				If pf.RgbBitCount = BitCount Then
					Return True
				End If
			End If
		Next
		Return False
	End Function
#End Region
End Class
