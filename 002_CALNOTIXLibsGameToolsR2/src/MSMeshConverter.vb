' Private nested classes model a mesh file's named objects, with vertex, color-vertex, face,
' texture-vertex and texture-face arrays plus one material each. Public Convert takes source and
' destination file paths and returns a Boolean.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

''' <summary>Provides support for conversion of Microsoft's Mesh files to
''' this library's mesh format.</summary>
<ComClass(MSMeshConverter.ClassId, MSMeshConverter.InterfaceId, MSMeshConverter.EventsId)> _
Public Class MSMeshConverter

#Region "COM GUIDs"
   ''' <summary>
   ''' ComClass on this class takes these three constants as its class, interface and events
   ''' identities, so changing one changes its COM identity.
   ''' </summary>
   Public Const ClassId As String = "AD133084-A076-489F-BABC-FD57B03F8A87"
   Public Const InterfaceId As String = "32968809-E5B7-4C54-ACAC-E3D54CD452F9"
   Public Const EventsId As String = "8D657F9F-4552-47AA-A075-62E7E4918249"
#End Region

#Region "Classes that reprisent the file structure"

   Private Class Point3
      Public X As Single
      Public Y As Single
      Public Z As Single
   End Class

   Private Class Point2
      Public X As Single
      Public Y As Single
   End Class

   ''' <summary>
   ''' Face3 serves both MeshObject.Faces and MeshObject.TFaces.
   ''' </summary>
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
   ''' Numbering starts at 1, so the twelve members run from 1 to 12.
   ''' </summary>
   Private Enum MaterialType
      AmbientColor = 1
      DiffuseColor
      SpecularColor
      SpecularLevel
      Glossiness
      SelfIllumination
      Opacity
      FilterColor
      Bump
      Reflection
      Refraction
      Displacement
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
      Public Ambient As Color
      Public Diffuse As Color
      Public Specular As Color
      Public SelfIllumination As Color
      Public SelfIlluminationValue As Single
      Public SpecularValue As Single
      Public GlossinessValue As Single
      Public SoftenValue As Single
      ''' <summary>
      ''' MapTypes(11) gives twelve slots, indices 0 to 11, one for each MaterialType member. Each
      ''' slot stays Nothing until assigned.
      ''' </summary>
      Public MapTypes(11) As MatierialTypePairs
   End Class

#End Region

   Public Function Convert(ByVal SourceFile As String, ByVal DestFile As String) As Boolean

   End Function

End Class
