' Static math helpers: move a point a given distance along an angle, measure straight-line
' distance in 2D and 3D, and rotate a position about a pivot with a yaw-pitch-roll matrix. Angles
' go straight to Math.Cos and Math.Sin, so they are radians.
Imports Microsoft.DirectX

<NUnit.Framework.TestFixture()> _
Public Class MathHelpers

#Region "Triangle"

#Region "Displacement"

  ''' <summary>
  ''' Example: P (1, 2), Speed 3 and Angle 0 give (4, 2). Angle π/2 gives about (1, 5).
  ''' </summary>
  Public Shared Sub Displacement(ByVal P As PointF, ByVal Speed As Single, ByVal Angle As Single, ByRef Displacement As PointF)
    Displacement.X = P.X + Math.Cos(Angle) * Speed
    Displacement.Y = P.Y + Math.Sin(Angle) * Speed
  End Sub

  Public Shared Sub Displacement(ByVal V As Vector2, ByVal Speed As Single, ByVal Angle As Single, ByRef Displacement As PointF)
    Displacement.X = V.X + Math.Cos(Angle) * Speed
    Displacement.Y = V.Y + Math.Sin(Angle) * Speed
  End Sub

  Public Shared Sub Displacement(ByVal P As PointF, ByVal Speed As Single, ByVal Angle As Single, ByRef Displacement As Vector2)
    Displacement.X = P.X + Math.Cos(Angle) * Speed
    Displacement.Y = P.Y + Math.Sin(Angle) * Speed
  End Sub

  Public Shared Sub Displacement(ByVal V As Vector2, ByVal Speed As Single, ByVal Angle As Single, ByRef Displacement As Vector2)
    Displacement.X = V.X + Math.Cos(Angle) * Speed
    Displacement.Y = V.Y + Math.Sin(Angle) * Speed
  End Sub

  Public Sub Displacement(ByVal X As Single, ByVal Y As Single, ByVal Speed As Single, ByVal Angle As Single, ByRef NewX As Single, ByRef NewY As Single)
    NewX = X + Math.Cos(Angle) * Speed
    NewY = Y + Math.Sin(Angle) * Speed
  End Sub

  ''' <summary>
  ''' Returns only the X or Y offset, with no start point added. Any other value falls out of the
  ''' Select and returns 0.
  ''' </summary>
  Public Shared Function Displacement(ByVal What As Displacement, ByVal Speed As Single, ByVal Angle As Single) As Single
    Select Case What
      Case Global.CALNOTIX.Libs.DX9Tools.Displacement.X
        Return Math.Cos(Angle) * Speed
      Case Global.CALNOTIX.Libs.DX9Tools.Displacement.Y
        Return Math.Sin(Angle) * Speed
    End Select
  End Function

#End Region

#Region "Distance"

  <NUnit.Framework.Test()> _
  Public Shared Function Distance(ByVal A As Vector2, ByVal B As Vector2) As Single
    ' Example: (0, 0) to (3, 4) gives 5.
    Return Math.Sqrt(Math.Abs(A.X - B.X) ^ 2 + Math.Abs(A.Y - B.Y) ^ 2)
  End Function

  Public Shared Function Distance(ByVal A As Vector3, ByVal B As Vector3) As Single
    Return Math.Sqrt(Math.Abs(A.X - B.X) ^ 2 + Math.Abs(A.Y - B.Y) ^ 2 + Math.Abs(A.Z - B.Z) ^ 2)
  End Function

#End Region

#End Region

#Region "Rotation"

  ''' <summary>
  ''' Rotates the offset from Axis to Position and adds it back to Axis. A Position equal to Axis
  ''' therefore returns Axis unchanged.
  ''' </summary>
  Public Shared Function RotateAroundAxis(ByVal Axis As Vector3, ByVal Position As Vector3, ByVal Rotation As Vector3) As Vector3
    Dim W As Matrix = Matrix.Identity
    Dim V As Vector3 = Vector3.Subtract(Position, Axis)
    W.Multiply(Matrix.Translation(V))

    ' Yaw comes from Rotation.X, pitch from Rotation.Y and roll from Rotation.Z. Multiplying the
    ' translation by the rotation leaves the rotated offset in the matrix's translation row (M41
    ' to M43), which is read out next.
    W.Multiply(Matrix.RotationYawPitchRoll(Rotation.X, Rotation.Y, Rotation.Z))
    Dim Result As New Vector3(Axis.X + W.M41, Axis.Y + W.M42, Axis.Z + W.M43)
    Return Result
  End Function

#End Region

End Class
