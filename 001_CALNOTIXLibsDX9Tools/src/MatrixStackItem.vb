''' <summary>
''' Holds one matrix paired with the MatrixFunction to apply it with. A new item starts with the
''' identity matrix and Multiply.
''' </summary>
Public Class MatrixStackItem
	Private menuFunction As MatrixFunction = CALNOTIX.Libs.DX9Tools.MatrixFunction.Multiply
	Private mobjMatrix As Microsoft.DirectX.Matrix = Microsoft.DirectX.Matrix.Identity

	Public Property [Function]() As MatrixFunction
		Get
			Return menuFunction
		End Get
		Set(ByVal Value As MatrixFunction)
			menuFunction = Value
		End Set
	End Property

	Public Property Matrix() As Microsoft.DirectX.Matrix
		Get
			Return mobjMatrix
		End Get
		Set(ByVal Value As Microsoft.DirectX.Matrix)
			mobjMatrix = Value
		End Set
	End Property

End Class
