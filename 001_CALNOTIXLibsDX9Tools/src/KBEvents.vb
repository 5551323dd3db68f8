' Turns successive DirectInput keyboard snapshots into KeyDown and KeyUp events. Each Update
' stores the new snapshot and scans all 256 key codes. It raises KeyDown with the keys held now,
' then KeyUp with the keys held in the previous snapshot but not in this one, and then keeps the
' snapshot for the next call. A key that stays held is reported in KeyDown on every Update, not
' only when it is first pressed.
Option Explicit On

Imports Microsoft.DirectX.DirectInput
Public Class KBEvents

  Public Event KeyUp(ByVal Keys() As Microsoft.DirectX.DirectInput.Key)
  Public Event KeyDown(ByVal Keys() As Microsoft.DirectX.DirectInput.Key)

  Private mobjCurrentState As KeyboardState
  Private mobjOldState As KeyboardState

  Public Sub Update(ByVal [State] As KeyboardState)

    mobjCurrentState = [State]
    DoKeyDown()
    DoKeyUp()
    ' This runs only after both scans, so that DoKeyUp compares against the previous call's
    ' snapshot.
    mobjOldState = mobjCurrentState

  End Sub

  Private Sub DoKeyDown()

    Dim i As Integer
    Dim kIdx As Key
    Dim k() As Key

    'get all the pressed keys
    For i = 0 To 255

      kIdx = i
      If mobjCurrentState.Item(kIdx) Then
        If k Is Nothing Then
          ReDim Preserve k(0)
        Else
          ' This grows the array by one element, so the old Length becomes the new last index.
          ReDim Preserve k(k.Length)
        End If

        k(k.Length - 1) = kIdx
      End If

    Next

    'if at least 1 down found, call the event
    If k IsNot Nothing Then
      RaiseEvent KeyDown(k)
    End If

  End Sub

  Private Sub DoKeyUp()

    Dim iC As Integer
    Dim kId As Key
    Dim kV() As Key

    'get all the released keys
    For iC = 0 To 255

      kId = iC
      If mobjOldState.Item(kId) = True And mobjCurrentState.Item(kId) = False Then
        If kV Is Nothing Then
          ReDim Preserve kV(0)
        Else
          ReDim Preserve kV(kV.Length)
        End If

        kV(kV.Length - 1) = kId
      End If

    Next

    'if at least 1 up found, call the event
    If kV IsNot Nothing Then
      RaiseEvent KeyUp(kV)
    End If

  End Sub


  Public ReadOnly Property CurrentState(ByVal Key As Key) As Boolean
    Get
      Return mobjCurrentState.Item(Key)
    End Get
  End Property

  Public ReadOnly Property CurrentState() As KeyboardState
    Get
      Return mobjCurrentState
    End Get
  End Property

  Public ReadOnly Property OldState(ByVal Key As Key) As Boolean
    Get
      Return mobjOldState.Item(Key)
    End Get
  End Property

  Public ReadOnly Property OldState() As KeyboardState
    Get
      Return mobjOldState
    End Get
  End Property

End Class
