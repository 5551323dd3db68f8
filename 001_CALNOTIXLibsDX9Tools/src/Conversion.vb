' Converts between DirectX Vector2 and System.Drawing Point or PointF in both directions, using
' stateless shared functions.
Imports Microsoft.DirectX
Imports System.Drawing

Public Class Conversion
    Public Shared Function Vector2ToPoint(ByVal V As Vector2) As Point
        Dim ptRet As Point
        ' CInt rounds each Single to the nearest integer, with ties going to the even value, so
        ' 2.5 becomes 2 and 3.5 becomes 4; values outside Integer range throw OverflowException.
        ptRet = New Point(CInt(V.X), CInt(V.Y))

        Return ptRet
    End Function
    Public Shared Function Vector2ToPointF(ByVal V As Vector2) As PointF
        Dim ptRet As PointF

        ptRet = New PointF(V.X, V.Y)

        Return ptRet
    End Function

    Public Shared Function PointToVector2(ByVal P As Point) As Vector2
        Dim v2Ret As Vector2
        v2Ret = New Vector2(P.X, P.Y)

        Return v2Ret
    End Function

    Public Shared Function PointFToVector2(ByVal P As PointF) As Vector2
        Dim v2Ret As Vector2
        v2Ret = New Vector2(P.X, P.Y)

        Return v2Ret
    End Function

End Class
