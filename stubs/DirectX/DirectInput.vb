' Stand-in for Managed DirectX 9 DirectInput (Microsoft.DirectX.DirectInput): the Key scan codes
' and a KeyboardState made from the keys held down, in place of a keyboard device's snapshot.

Namespace Microsoft.DirectX.DirectInput

    Public Enum Key
        A = 30
        Space = 57
    End Enum

    Public Structure KeyboardState
        Private mblnDown As Boolean()

        Public Sub New(ByVal ParamArray Held As Key())
            ReDim mblnDown(255)
            For Each K As Key In Held
                mblnDown(K) = True
            Next
        End Sub

        ''' <summary>True while the key is held; an empty state holds none.</summary>
        Default Public ReadOnly Property Item(ByVal K As Key) As Boolean
            Get
                Return mblnDown IsNot Nothing AndAlso mblnDown(K)
            End Get
        End Property
    End Structure

End Namespace
