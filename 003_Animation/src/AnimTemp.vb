' Advances a keyframed track of Vector3 values against a clock and returns the value blended
' between its current key and its next key. Animation.Update keeps its place in the track's own
' BaseTime and CurrentKeyIndex, so the same track must be passed on every frame, and its BaseTime
' must be set to the starting time before the first call. V3Track supplies the key accessors that
' Update relies on, and GetNextKey wraps from the last key back to key 0. Its overridden list
' methods reject any key that is not an IKeyVector3, so the casts in those accessors hold for keys
' added through them.
Imports Microsoft.DirectX
Imports CALNOTIX.Libs

Public Module Animation

    ''' <summary>
    ''' Each key's Time is treated as the length of its segment, measured from BaseTime. Example:
    ''' BaseTime 0, key 0 Time 100, key 1 Time 200, current time 150. Since 150 exceeds 100,
    ''' BaseTime becomes 100 and key 1 becomes current, giving (150 - 100) / 200 = 0.25 of the way
    ''' from key 1 to key 2.
    ''' </summary>
    Public Function Update(ByVal T As V3Track, ByVal lngCurrentTime As Long) As Vector3
        Dim fltPercent As Single
        ' An empty track yields the zero vector instead of indexing a key that does not exist.
        If T.Count = 0 Then Return CType(Nothing, Vector3)

        If lngCurrentTime - T.BaseTime > T(T.CurrentKeyIndex).Time Then
            'Check to see if we are past the time for this key.
            'If we are go to the next key
            T.BaseTime += T(T.CurrentKeyIndex).Time
            ' Only one key is passed per call, so after a long gap the clamp below holds the next
            ' key's value until later calls catch up.
            T.CurrentKeyIndex += 1
        End If


        If T.CurrentKeyIndex > T.Count - 1 Then T.CurrentKeyIndex = 0

        fltPercent = (lngCurrentTime - T.BaseTime) / T.GetCurrentKey.Time
        If fltPercent > 1 Then fltPercent = 1
        Return Vector3.Lerp(T.GetCurrentKey.Value, T.GetNextKey.Value, fltPercent)

    End Function

End Module

Public Class V3Track
    Inherits DX9Tools.Animation.Track

    Public Function GetCurrentKey() As DX9Tools.Animation.IKeyVector3
        Return CType(Me.Item(mintCurrentKey), DX9Tools.Animation.IKeyVector3)
    End Function

    ''' <summary>
    ''' At key 0 there is no backward wrap, so the current key itself is returned.
    ''' </summary>
    Public Function GetPreviousKey() As DX9Tools.Animation.IKeyVector3
        If Me.CurrentKeyIndex = 0 Then
            Return CType(Me.Item(mintCurrentKey), DX9Tools.Animation.IKeyVector3)
        Else
            Return CType(Me.Item(mintCurrentKey - 1), DX9Tools.Animation.IKeyVector3)
        End If

    End Function

    Public Function GetNextKey() As DX9Tools.Animation.IKeyVector3
        If Me.CurrentKeyIndex = Me.Count - 1 Then
            Return CType(Me.Item(0), DX9Tools.Animation.IKeyVector3)
        Else
            Return CType(Me.Item(mintCurrentKey + 1), DX9Tools.Animation.IKeyVector3)
        End If

    End Function

    Public ReadOnly Property EndOfTrack() As Boolean
        Get
            Return (Me.CurrentKeyIndex = (Me.Count - 1))
        End Get
    End Property

    Public Overrides Function Add(ByVal Item As DX9Tools.Animation.IKey) As Integer

        If Not TypeOf Item Is DX9Tools.Animation.IKeyVector3 Then _
        Throw New InvalidCastException("'Item' Does not implement IKeyVector3.")

        Return MyBase.Add(Item)

    End Function

    Public Overrides Sub Insert(ByVal Index As Integer, ByVal Item As DX9Tools.Animation.IKey)

        If Not TypeOf Item Is DX9Tools.Animation.IKeyVector3 Then _
        Throw New InvalidCastException("'Item' Does not implement IKeyVector3.")

        MyBase.Insert(Index, Item)

    End Sub

    Public Overrides Sub Swap(ByVal Item1 As DX9Tools.Animation.IKey, ByVal Item2 As DX9Tools.Animation.IKey)

        If Not TypeOf Item1 Is DX9Tools.Animation.IKeyVector3 Then _
        Throw New InvalidCastException("'Item1' Does not implement IKeyVector3.")

        If Not TypeOf Item2 Is DX9Tools.Animation.IKeyVector3 Then _
        Throw New InvalidCastException("'Item2' Does not implement IKeyVector3.")

        MyBase.Swap(Item1, Item2)

    End Sub

    Public Overrides Sub Remove(ByVal Item As DX9Tools.Animation.IKey)

        If Not TypeOf Item Is DX9Tools.Animation.IKeyVector3 Then _
        Throw New InvalidCastException("'Item' Does not implement IKeyVector3.")

        MyBase.Remove(Item)

    End Sub

    Public Overrides Function IndexOf(ByVal Item As DX9Tools.Animation.IKey) As Integer

        If Not TypeOf Item Is DX9Tools.Animation.IKeyVector3 Then _
        Throw New InvalidCastException("'Item' Does not implement IKeyVector3.")

        Return MyBase.IndexOf(Item)

    End Function
End Class
