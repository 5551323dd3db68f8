' Exposes a COM-visible class whose Convert method takes a source and destination path and returns
' False without reading or writing either file. Private nested types describe a mesh model: named
' objects with vertices, per-vertex colors, faces, texture vertices and texture faces, each tied
' to a Material holding colors, scalar values and twelve map slots.
Imports System.Runtime.InteropServices

<ComClass(CXMReader.ClassId, CXMReader.InterfaceId, CXMReader.EventsId)> _
Public Class CXMReader

    ''' <summary>
    ''' These three GUID strings feed the ComClass attribute above as class, interface and events
    ''' identifiers, so changing any of them changes the COM identity that clients bind to.
    ''' </summary>
    Public Const ClassId As String = "195C0D4E-B491-4454-861E-4F59604D6D0A"
    Public Const InterfaceId As String = "C90E35CB-54DC-41FB-BBA0-4A8D16829287"
    Public Const EventsId As String = "B48D20DD-81A9-454C-9585-E9F0B55B3C9C"

#Region " Structures "
    Private Class Point3
        Public X As Single
        Public Y As Single
        Public Z As Single
    End Class
    Private Class Point2
        Public X As Single
        Public Y As Single
    End Class

    Private Class Face3
        Public V1 As Single
        Public V2 As Single
        Public V3 As Single
    End Class

    Private Class MeshObject
        Public Name As String
        Public Verts() As Point3
        Public ColorVerts() As Point3
        Public Faces() As Face3
        Public TVerts() As Point2
        Public TFaces() As Face3
        Public Material As Material
    End Class

    ''' <summary>
    ''' Values run from 1 (&amp;H1) to 12 (&amp;HC), the same count as the twelve MapTypes slots in
    ''' Material.
    ''' </summary>
    Private Enum MaterialType
        AmbientColor = &H1
        DiffuseColor = &H2
        SpecularColor = &H3
        SpecularLevel = &H4
        Glossiness = &H5
        SelfIllumination = &H6
        Opacity = &H7
        FilterColor = &H8
        Bump = &H9
        Reflection = &HA
        Refraction = &HB
        Displacement = &HC
    End Enum
    Private Class MatierialTypePairs
        Public MatType As MaterialType
        Public Value As Single
        Public Filename As String
    End Class
    Private Class Material
        Public Name As String
        Public TwoSided As Boolean
        Public Opacity As Single
        Public AmbientDiffuseLock As Boolean
        Public DiffuseSpecularLock As Boolean
        Public Ambient As System.Drawing.Color
        Public Diffuse As System.Drawing.Color
        Public Specular As System.Drawing.Color
        Public SelfIllumination As System.Drawing.Color
        Public SelfIlluminationValue As Single
        Public SpecularValue As Single
        Public GlossinessValue As Single
        Public SoftenValue As Single
        ''' <summary>
        ''' The bound 11 gives twelve elements, indices 0 to 11, each starting as Nothing until
        ''' assigned.
        ''' </summary>
        Public MapTypes(11) As MatierialTypePairs
    End Class
#End Region

    ''' <summary>
    ''' Returns False for every input.
    ''' </summary>
    Public Function Convert(ByVal SourceFile As String, ByVal DestFile As String) As Boolean

        Return False

    End Function

End Class
