' Combines several keyed tracks into one transform matrix, sampled at the time given by a
' callback. Each enabled CustomTrack contributes a matrix built from the Vector3 blended between
' its current key and the key after it. These matrices are multiplied into an identity matrix in
' track order. BuildMatrix only reads each track's key index and base time; UpdateTracks is what
' moves them forward, so it belongs before BuildMatrix on each frame.
Imports Microsoft.DirectX
Imports CALNOTIX.Libs

Public Class CustomAni
    Inherits DX9Tools.Animation.AnimationController

    Private mobjTimeCallback As GetTheTime
    Public Property TimeCallback() As GetTheTime
        Get
            Return mobjTimeCallback
        End Get
        Set(ByVal value As GetTheTime)
            mobjTimeCallback = value
        End Set
    End Property
    ''' <summary>
    ''' The clock is read once, so every track is sampled at the same instant.
    ''' </summary>
    Public Function BuildMatrix() As Matrix
        Dim i As Integer
        Dim Key As Object
        Dim K2 As Object
        Dim lngTime As Long = mobjTimeCallback()
        'Initialize
        Dim Mat As Matrix = Microsoft.DirectX.Matrix.Identity

        For i = 0 To Me.Count - 1

            ' DirectCast throws if a track in the controller is not a CustomTrack.
            Dim T As CustomTrack = DirectCast(Me(i), CustomTrack)
            If T.Enabled Then

                Dim Pct As Single
                Dim V As Vector3

                Key = T.GetCurrentKey
                Dim M As Matrix = Matrix.Identity

                ' A key of any other type leaves M as identity, so that track adds nothing to the
                ' product.
                If TypeOf Key Is DX9Tools.Animation.KeyVector3 Then
                    'Setup for next key
                    If T.CurrentKeyIndex + 1 > T.Count - 1 Then 'If this is true, then we are a loop track
                        K2 = T.Item(0)
                    Else
                        K2 = T.Item(T.CurrentKeyIndex + 1)
                    End If

                    Dim v3 As DX9Tools.Animation.KeyVector3 = CType(Key, DX9Tools.Animation.KeyVector3)
                    ' Pct is not clamped. If the track has not been advanced past this key,
                    ' elapsed time beyond v3.Time gives a Pct above 1, and Lerp carries the value
                    ' past the next key.
                    Pct = (lngTime - T.BaseTime) / v3.Time
                    V = Vector3.Lerp(v3.Value, CType(K2, DX9Tools.Animation.KeyVector3).Value, Pct)

                    ' Scale replaces M with a scaling matrix built from V.
                    M.Scale(V)
                    v3 = Nothing


                ElseIf TypeOf Key Is DX9Tools.Animation.KeyVector3 Then
                    'Setup for next key
                    If T.CurrentKeyIndex + 1 > T.Count - 1 Then 'If this is true, then we are a loop track
                        K2 = T.Item(0)
                    Else
                        K2 = T.Item(T.CurrentKeyIndex + 1)
                    End If

                    Dim v3 As DX9Tools.Animation.KeyVector3 = CType(Key, DX9Tools.Animation.KeyVector3)
                    Pct = (lngTime - T.BaseTime) / v3.Time
                    V = Vector3.Lerp(v3.Value, CType(K2, DX9Tools.Animation.KeyVector3).Value, Pct)

                    M.RotateYawPitchRoll(V.X, V.Y, V.Z)
                    v3 = Nothing
                End If

                ' Multiply sets Mat to Mat times M, so the tracks are applied in index order.
                Mat.Multiply(M)
            End If
        Next
        Return Mat
    End Function
    Public Sub UpdateTracks()
        Dim i As Integer
        For i = 0 To Me.Count - 1
            DirectCast(Me(i), CustomTrack).Update()

        Next
    End Sub

    Public Sub New(ByVal TCallback As GetTheTime)
        mobjTimeCallback = TCallback
    End Sub

End Class

Public Delegate Function GetTheTime() As Long
