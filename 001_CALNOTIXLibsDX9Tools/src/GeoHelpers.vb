' Static geometry helpers: load a mesh file with its materials and textures into a MeshEx,
' generate points along an elliptical curve, and turn a rectangle into four corner vectors. The
' curve overloads funnel into two workers, one producing Vector2 and one Vector3. The Point,
' PointF and shorthand overloads call them with upper bound 359 and one-degree steps from zero.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class GeoHelpers

  Public Shared Function LoadMesh(ByVal Filename As String, ByVal Dev As Device, ByVal Textures As Collections.SimpleTextureCollection, Optional ByVal MeshFlags As Direct3D.MeshFlags = Direct3D.MeshFlags.Managed) As MeshEx

    Dim RT As New MeshEx
    Dim Materials As Direct3D.ExtendedMaterial()

    ' Mesh.FromFile fills Materials. If it comes back Nothing, the result holds only the mesh and
    ' no material entries.
    RT.Mesh = Direct3D.Mesh.FromFile(Filename, MeshFlags, Dev, Materials)
    With RT
      If Not Materials Is Nothing Then
        .SetMaterialCount(Materials.Length, False)

        Dim MTC As MaterialTextureCombo
        For i As Integer = 0 To .MaterialCount - 1
          MTC = New MaterialTextureCombo
          MTC.Material = Materials(i).Material3D
          ' Slot 0 gets the texture's index in Textures when the mesh names a file and a
          ' collection was given. It gets -1 when the name is empty or no collection was passed,
          ' and it is not set at all when the name is Nothing. The name is used exactly as stored
          ' in the mesh file.
          If Not Materials(i).TextureFilename Is Nothing Then
            If Materials(i).TextureFilename.Length > 0 And Not Textures Is Nothing Then 'Texture File exists
              MTC(0) = Textures.Add(Direct3D.TextureLoader.FromFile(Dev, Materials(i).TextureFilename))
            Else
              MTC(0) = -1 'Has textures but <none> selected
            End If
          End If
          .SetMaterial(i, MTC)
        Next
      End If
    End With

    Return RT
  End Function

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByRef Pts() As Point)
    Dim TempPts() As Vector2
    ' The result is rounded to whole numbers as each value is converted to Point.
    GenerateEllipsePoints(R, 359, Direct3D.Geometry.DegreeToRadian(1), Direct3D.Geometry.DegreeToRadian(0), TempPts)
    ReDim Pts(359)
    For i As Integer = 0 To 359
      Pts(i) = New Point(TempPts(i).X, TempPts(i).Y)
    Next
  End Sub

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByRef Pts() As PointF)
    Dim TempPts() As Vector2
    GenerateEllipsePoints(R, 359, Direct3D.Geometry.DegreeToRadian(1), Direct3D.Geometry.DegreeToRadian(0), TempPts)
    ReDim Pts(359)
    For i As Integer = 0 To 359
      Pts(i) = New PointF(TempPts(i).X, TempPts(i).Y)
    Next
  End Sub

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByRef Pts() As Vector2)
    GenerateEllipsePoints(R, 359, Direct3D.Geometry.DegreeToRadian(1), Direct3D.Geometry.DegreeToRadian(0), Pts)
  End Sub

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByVal NumPoints As Integer, ByVal DegPerPoint As Single, ByVal StartDeg As Single, ByRef Pts() As Vector2)
    ' ReDim takes an upper bound, so NumPoints 359 gives 360 points, one per degree from 0 to 359.
    ReDim Pts(NumPoints)
    Dim Theta As Single = StartDeg
    For i As Integer = 0 To NumPoints
      ' Left and Top act as the centre, and Right and Bottom as the X and Y scale. Example: R at
      ' (10, 20), sized 30 by 40, has Right 40 and Bottom 60, so Theta 0 gives (50, 20). Theta
      ' goes straight to Math.Cos and Math.Sin, so DegPerPoint and StartDeg must be radians.
      Pts(i) = New Vector2(R.Left + Math.Cos(Theta) * R.Right, R.Top + Math.Sin(Theta) * R.Bottom)
      Theta += DegPerPoint
    Next
  End Sub

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByRef Pts() As Vector3)
    GenerateEllipsePoints(R, Orientation.XY, 359, Direct3D.Geometry.DegreeToRadian(1), Direct3D.Geometry.DegreeToRadian(0), Pts)
  End Sub

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByVal Orient As Orientation, ByRef Pts() As Vector3)
    GenerateEllipsePoints(R, Orient, 359, Direct3D.Geometry.DegreeToRadian(1), Direct3D.Geometry.DegreeToRadian(0), Pts)
  End Sub

  Public Shared Sub GenerateEllipsePoints(ByVal R As System.Drawing.RectangleF, ByVal Orient As Orientation, ByVal NumPoints As Integer, ByVal DegPerPoint As Single, ByVal StartDeg As Single, ByRef Pts() As Vector3)
    ReDim Pts(NumPoints)
    Dim Theta As Single = StartDeg
    For i As Integer = 0 To NumPoints
      ' Orient picks which two axes carry the curve, and the third axis stays 0. An Orient outside
      ' these three cases leaves that entry as the zero vector.
      Select Case Orient
        Case Orientation.XY
          Pts(i) = New Vector3(R.Left + Math.Cos(Theta) * R.Right, R.Top + Math.Sin(Theta) * R.Bottom, 0)
        Case Orientation.XZ
          Pts(i) = New Vector3(R.Left + Math.Cos(Theta) * R.Right, 0, R.Top + Math.Sin(Theta) * R.Bottom)
        Case Orientation.ZY
          Pts(i) = New Vector3(0, R.Top + Math.Sin(Theta) * R.Bottom, R.Left + Math.Cos(Theta) * R.Right)
      End Select
      Theta += DegPerPoint
    Next
  End Sub

  ''' <summary>
  ''' Corners come in bottom-left, bottom-right, top-left, top-right order at Z 0, which a
  ''' four-vertex triangle strip turns into two triangles covering the rectangle.
  ''' </summary>
  Public Shared Function Vector3FromRectangle(ByVal R As RectangleF) As Vector3()
    Dim Verts(3) As Vector3
    Verts(0) = New Vector3(R.Left, R.Bottom, 0)
    Verts(1) = New Vector3(R.Right, R.Bottom, 0)
    Verts(2) = New Vector3(R.Left, R.Top, 0)
    Verts(3) = New Vector3(R.Right, R.Top, 0)
    Return Verts
  End Function

End Class
