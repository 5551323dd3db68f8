' Stand-in for Managed DirectX 9 (Microsoft.DirectX): the vector and matrix math the project
' calls, computed for real in the Direct3D conventions (row vectors, v * M; left-handed).

Namespace Microsoft.DirectX

    Public Class DirectXException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub

        Public Sub New(ByVal Message As String, ByVal Inner As Exception)
            MyBase.New(Message, Inner)
        End Sub
    End Class

    Public Structure Vector2
        Public X As Single
        Public Y As Single

        Public Sub New(ByVal X As Single, ByVal Y As Single)
            Me.X = X
            Me.Y = Y
        End Sub
    End Structure

    Public Structure Vector3
        Public X As Single
        Public Y As Single
        Public Z As Single

        Public Sub New(ByVal X As Single, ByVal Y As Single, ByVal Z As Single)
            Me.X = X
            Me.Y = Y
            Me.Z = Z
        End Sub

        Public Shared Function Add(ByVal A As Vector3, ByVal B As Vector3) As Vector3
            Return New Vector3(A.X + B.X, A.Y + B.Y, A.Z + B.Z)
        End Function

        Public Shared Function Subtract(ByVal A As Vector3, ByVal B As Vector3) As Vector3
            Return New Vector3(A.X - B.X, A.Y - B.Y, A.Z - B.Z)
        End Function

        ''' <summary>A + (B - A) * S; S is not clamped.</summary>
        Public Shared Function Lerp(ByVal A As Vector3, ByVal B As Vector3, ByVal S As Single) As Vector3
            Return New Vector3(A.X + (B.X - A.X) * S, A.Y + (B.Y - A.Y) * S, A.Z + (B.Z - A.Z) * S)
        End Function

        ''' <summary>
        ''' Dot, Cross and Normalize are Friend here, while Managed DirectX makes them public on
        ''' Vector3.
        ''' </summary>
        Friend Shared Function Dot(ByVal A As Vector3, ByVal B As Vector3) As Single
            Return A.X * B.X + A.Y * B.Y + A.Z * B.Z
        End Function

        Friend Shared Function Cross(ByVal A As Vector3, ByVal B As Vector3) As Vector3
            Return New Vector3(A.Y * B.Z - A.Z * B.Y, A.Z * B.X - A.X * B.Z, A.X * B.Y - A.Y * B.X)
        End Function

        Friend Shared Function Normalize(ByVal A As Vector3) As Vector3
            Dim L As Single = CSng(Math.Sqrt(Dot(A, A)))
            Return New Vector3(A.X / L, A.Y / L, A.Z / L)
        End Function
    End Structure

    Public Structure Matrix
        Public M11, M12, M13, M14 As Single
        Public M21, M22, M23, M24 As Single
        Public M31, M32, M33, M34 As Single
        Public M41, M42, M43, M44 As Single

        Private Function ToArray() As Single(,)
            Return New Single(,) {{M11, M12, M13, M14}, {M21, M22, M23, M24}, {M31, M32, M33, M34}, {M41, M42, M43, M44}}
        End Function

        Private Sub Load(ByVal A As Single(,))
            M11 = A(0, 0) : M12 = A(0, 1) : M13 = A(0, 2) : M14 = A(0, 3)
            M21 = A(1, 0) : M22 = A(1, 1) : M23 = A(1, 2) : M24 = A(1, 3)
            M31 = A(2, 0) : M32 = A(2, 1) : M33 = A(2, 2) : M34 = A(2, 3)
            M41 = A(3, 0) : M42 = A(3, 1) : M43 = A(3, 2) : M44 = A(3, 3)
        End Sub

        Private Shared Function FromArray(ByVal A As Single(,)) As Matrix
            Dim M As Matrix
            M.Load(A)
            Return M
        End Function

        Public Shared ReadOnly Property Identity() As Matrix
            Get
                Return FromArray(New Single(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
            End Get
        End Property

        Public Shared Function Add(ByVal A As Matrix, ByVal B As Matrix) As Matrix
            Return Combine(A, B, 1)
        End Function

        Public Shared Function Subtract(ByVal A As Matrix, ByVal B As Matrix) As Matrix
            Return Combine(A, B, -1)
        End Function

        ''' <summary>A + Sign * B, element by element.</summary>
        Private Shared Function Combine(ByVal A As Matrix, ByVal B As Matrix, ByVal Sign As Single) As Matrix
            Dim X = A.ToArray(), Y = B.ToArray()
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    X(r, c) += Sign * Y(r, c)
                Next
            Next
            Return FromArray(X)
        End Function

        ''' <summary>A then B: a row vector v becomes v * A * B.</summary>
        Public Shared Function Multiply(ByVal A As Matrix, ByVal B As Matrix) As Matrix
            Dim X = A.ToArray(), Y = B.ToArray()
            Dim R(3, 3) As Single
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        R(i, j) += X(i, k) * Y(k, j)
                    Next
                Next
            Next
            Return FromArray(R)
        End Function

        Public Shared Function MultiplyTranspose(ByVal A As Matrix, ByVal B As Matrix) As Matrix
            Dim P = Multiply(A, B).ToArray()
            Dim T(3, 3) As Single
            For r As Integer = 0 To 3
                For c As Integer = 0 To 3
                    T(c, r) = P(r, c)
                Next
            Next
            Return FromArray(T)
        End Function

        ''' <summary>Gauss-Jordan elimination with partial pivoting; a singular matrix throws.</summary>
        Public Shared Function Invert(ByVal Source As Matrix) As Matrix
            Dim A = Source.ToArray()
            Dim Res = Identity.ToArray()
            For c As Integer = 0 To 3
                Dim p As Integer = c
                For r As Integer = c + 1 To 3
                    If Math.Abs(A(r, c)) > Math.Abs(A(p, c)) Then p = r
                Next
                If A(p, c) = 0 Then Throw New DirectXException("The matrix cannot be inverted.")
                For k As Integer = 0 To 3
                    Dim t As Single = A(c, k) : A(c, k) = A(p, k) : A(p, k) = t
                    t = Res(c, k) : Res(c, k) = Res(p, k) : Res(p, k) = t
                Next
                Dim d As Single = A(c, c)
                For k As Integer = 0 To 3
                    A(c, k) /= d
                    Res(c, k) /= d
                Next
                For r As Integer = 0 To 3
                    If r <> c Then
                        Dim f As Single = A(r, c)
                        For k As Integer = 0 To 3
                            A(r, k) -= f * A(c, k)
                            Res(r, k) -= f * Res(c, k)
                        Next
                    End If
                Next
            Next
            Return FromArray(Res)
        End Function

        Public Shared Function Scaling(ByVal V As Vector3) As Matrix
            Dim M As Matrix = Identity
            M.M11 = V.X : M.M22 = V.Y : M.M33 = V.Z
            Return M
        End Function

        Public Shared Function Translation(ByVal V As Vector3) As Matrix
            Dim M As Matrix = Identity
            M.M41 = V.X : M.M42 = V.Y : M.M43 = V.Z
            Return M
        End Function

        ''' <summary>Roll about Z, then pitch about X, then yaw about Y (radians).</summary>
        Public Shared Function RotationYawPitchRoll(ByVal Yaw As Single, ByVal Pitch As Single, ByVal Roll As Single) As Matrix
            Dim cz = CSng(Math.Cos(Roll)), sz = CSng(Math.Sin(Roll))
            Dim cx = CSng(Math.Cos(Pitch)), sx = CSng(Math.Sin(Pitch))
            Dim cy = CSng(Math.Cos(Yaw)), sy = CSng(Math.Sin(Yaw))
            Dim Z = FromArray(New Single(,) {{cz, sz, 0, 0}, {-sz, cz, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
            Dim X = FromArray(New Single(,) {{1, 0, 0, 0}, {0, cx, sx, 0}, {0, -sx, cx, 0}, {0, 0, 0, 1}})
            Dim Y = FromArray(New Single(,) {{cy, 0, -sy, 0}, {0, 1, 0, 0}, {sy, 0, cy, 0}, {0, 0, 0, 1}})
            Return Multiply(Multiply(Z, X), Y)
        End Function

        Public Shared Function LookAtLH(ByVal Eye As Vector3, ByVal At As Vector3, ByVal Up As Vector3) As Matrix
            Dim ZAxis = Vector3.Normalize(Vector3.Subtract(At, Eye))
            Dim XAxis = Vector3.Normalize(Vector3.Cross(Up, ZAxis))
            Dim YAxis = Vector3.Cross(ZAxis, XAxis)
            Return FromArray(New Single(,) {{XAxis.X, YAxis.X, ZAxis.X, 0}, {XAxis.Y, YAxis.Y, ZAxis.Y, 0}, {XAxis.Z, YAxis.Z, ZAxis.Z, 0},
                {-Vector3.Dot(XAxis, Eye), -Vector3.Dot(YAxis, Eye), -Vector3.Dot(ZAxis, Eye), 1}})
        End Function

        Public Shared Function PerspectiveFovLH(ByVal FieldOfViewY As Single, ByVal AspectRatio As Single, ByVal ZNear As Single, ByVal ZFar As Single) As Matrix
            Dim YScale = CSng(1 / Math.Tan(FieldOfViewY / 2))
            Dim Q = ZFar / (ZFar - ZNear)
            Return FromArray(New Single(,) {{YScale / AspectRatio, 0, 0, 0}, {0, YScale, 0, 0}, {0, 0, Q, 1}, {0, 0, -ZNear * Q, 0}})
        End Function

        ''' <summary>In place: this matrix becomes Me * M.</summary>
        Public Sub Multiply(ByVal M As Matrix)
            Load(Multiply(Me, M).ToArray())
        End Sub

        ''' <summary>In place: this matrix becomes that scaling.</summary>
        Public Sub Scale(ByVal V As Vector3)
            Load(Scaling(V).ToArray())
        End Sub

        Public Sub Translate(ByVal X As Single, ByVal Y As Single, ByVal Z As Single)
            Load(Translation(New Vector3(X, Y, Z)).ToArray())
        End Sub

        Public Sub RotateYawPitchRoll(ByVal Yaw As Single, ByVal Pitch As Single, ByVal Roll As Single)
            Load(RotationYawPitchRoll(Yaw, Pitch, Roll).ToArray())
        End Sub
    End Structure

End Namespace
