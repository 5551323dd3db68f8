Imports Microsoft.DirectX

Public Class LightHelpers

  Public Shared Function CreateDirectionalLight(ByVal Color As System.Drawing.Color, ByVal Orient As Direction) As Microsoft.DirectX.Direct3D.Light
    Dim L As New Microsoft.DirectX.Direct3D.Light
    L.Type = Direct3D.LightType.Directional
    L.Direction = New Vector3(0, 0, -1)

    ' Only the first flag found in the order X, Y, Z is used. None keeps the default direction (0,
    ' 0, -1).
    If Orient = Direction.None Then
    ElseIf Orient And Direction.X Then
      L.Direction = New Vector3(-1, 0, 0)
    ElseIf Orient And Direction.Y Then
      L.Direction = New Vector3(0, -1, 0)
    ElseIf Orient And Direction.Z Then
      L.Direction = New Vector3(0, 0, -1)
    End If
    L.Ambient = Color
    L.Diffuse = L.Ambient
    Return L
  End Function

End Class
