' A keyed track that advances itself against a clock callback, moving one key per Update call and
' wrapping from the last key back to key 0.
Imports CALNOTIX.Libs

Public Class CustomTrack
    Inherits DX9Tools.Animation.Track

    Private mobjTimeCallback As GetTheTime
    Public Sub New(ByVal TCallback As GetTheTime)
        mobjTimeCallback = TCallback
    End Sub

    Public Function GetCurrentKey() As Object
        Return Me.Item(mintCurrentKey)

    End Function

    Public Sub MoveNext()
        '-----------------------------------------------------------------------------------------------------------------
        'Move to the next key
        '-----------------------------------------------------------------------------------------------------------------

        mintCurrentKey += 1


        If mintCurrentKey > Me.Count - 1 Then mintCurrentKey = 0

    End Sub

    Public Sub Update()
        Dim lngCurrentTime As Long = mobjTimeCallback()
        ' When the track advances, BaseTime is reset to the current time rather than to the end of
        ' the key. Any overshoot past the key's Time is therefore dropped, and the new key starts
        ' from this call.
        If lngCurrentTime > mlngBaseTime + Me.Item(mintCurrentKey).Time Then
            MoveNext()
            mlngBaseTime = lngCurrentTime
        End If

    End Sub
    Public Property TimeCallback() As GetTheTime
        Get
            Return mobjTimeCallback
        End Get
        Set(ByVal Value As GetTheTime)
            mobjTimeCallback = Value
        End Set
    End Property
End Class
