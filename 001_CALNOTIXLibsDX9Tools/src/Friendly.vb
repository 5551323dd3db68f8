' Stores a texture stage's settings in a small XML file and reads them back, using a DataSet that
' treats the root's child element as a one-row table. PrivateSaveTextureState writes each setting
' through SetINIData under a key of the form "stage:Name", storing enums as Int32 text. GetINIData
' reads single values back. Each SetINIData call rereads and rewrites the whole file, so saving
' one stage takes one file round trip per setting.
Imports System.Xml
Imports Microsoft.VisualBasic
Imports Microsoft.DirectX.Direct3D
Imports System.Drawing.Color

Friend Module Friendly
	Friend Sub PrivateSaveTextureState(ByVal File As String, ByVal Stage As Integer, ByVal State As TextureState)
		' The stage-number prefix lets up to eight stages share the one "Header" table; for
		' example, stage 2's alpha operation is stored as "2:AlphaOperation".
		SetINIData(File, "Header", Stage.ToString & ":" & "AlphaArgument0", CType(State.AlphaArgument0, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "AlphaArgument1", CType(State.AlphaArgument1, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "AlphaArgument2", CType(State.AlphaArgument2, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "AlphaOperation", CType(State.AlphaOperation, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "BumpEnvironmentLuminanceOffset", State.BumpEnvironmentLuminanceOffset.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "BumpEnvironmentLuminanceScale", State.BumpEnvironmentLuminanceScale.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "BumpEnvironmentMaterial00", State.BumpEnvironmentMaterial00.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "BumpEnvironmentMaterial01", State.BumpEnvironmentMaterial01.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "BumpEnvironmentMaterial10", State.BumpEnvironmentMaterial10.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "BumpEnvironmentMaterial11", State.BumpEnvironmentMaterial11.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ColorArgument0", CType(State.ColorArgument0, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ColorArgument1", CType(State.ColorArgument1, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ColorArgument2", CType(State.ColorArgument2, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ColorOperation", CType(State.ColorOperation, System.Int32).ToString)
		' The constant color is saved as four separate integer channels, so a loader can rebuild
		' it with Color.FromArgb.
		SetINIData(File, "Header", Stage.ToString & ":" & "ConstantColorA", CType(State.ConstantColor.A, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ConstantColorR", CType(State.ConstantColor.R, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ConstantColorG", CType(State.ConstantColor.G, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ConstantColorB", CType(State.ConstantColor.B, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "ResultArgument", CType(State.ResultArgument, System.Int32).ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "TextureCoordinateIndex", State.TextureCoordinateIndex.ToString)
		SetINIData(File, "Header", Stage.ToString & ":" & "TextureTransform", CType(State.TextureTransform, System.Int32).ToString)
	End Sub


	''' <summary>
	''' The file is parsed again on every call, and only the first row of the Node table is read.
	''' Any failure, such as a missing file, table, row or column, returns Nothing.
	''' </summary>
	Friend Function GetINIData(ByVal strFile As String, ByVal Node As String, ByVal Data As String) As String
		Dim ds As New DataSet
		Dim dt As DataTable
		Try
			ds.ReadXml(strFile)
			dt = ds.Tables.Item(Node)
			Return CStr(dt.Rows(0).Item(Data))
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	Friend Sub SetINIData(ByVal strFile As String, ByVal Node As String, ByVal Data As String, ByVal Value As String)
		Dim ds, ds2 As New DataSet
		' This placeholder table only stands in until ReadXml succeeds, at which point dt is
		' replaced with the loaded table.
		Dim dt As DataTable = ds2.Tables.Add(Node)
		Try
			ds.ReadXml(strFile)
			dt = ds.Tables(Node)
			' Only row 0 is changed, then the whole DataSet is written back over the file.
			dt.Rows(0).Item(Data) = Value
			ds.WriteXml(strFile)
		Catch ex1 As System.IO.FileNotFoundException
			Dim xml As New XmlTextWriter(strFile, System.Text.Encoding.ASCII)
			With xml
				.WriteStartDocument()
				.WriteStartElement(Node)
				.WriteElementString(Data, Value)
				.WriteEndElement()
				.WriteEndDocument()
				.Flush()
				.Close()
			End With
			xml = Nothing
		Catch ex As Exception
			' When the file exists but has no column for this key, the column is added to the
			' loaded table and its DataSet is written back to the file.
			dt.Columns.Add(Data)
			dt.Rows(0).Item(Data) = Value
			dt.DataSet.WriteXml(strFile)
		End Try
	End Sub
End Module
