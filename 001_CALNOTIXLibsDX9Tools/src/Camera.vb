Option Explicit On 
Option Strict On
Option Compare Binary

Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

''' <summary>
''' This is the camera class.  It holds matrixes which are created from the position and other camera settings,
''' which are then applied to the DX9 device.  To make life easier, the camera settings attributes will automatically
''' create the matrices and apply to the DX9 device, unless the AutoUpdate properties are set to false.  If they are
''' set to false, then you must call UpdateView and UpdateProjection after adjusting things like the position.
''' </summary>
''' <remarks>
''' This class only uses the PerspectiveFovLH method for the projection matrix.
''' You can set the DX9 device for the camera here, or in any of the set methods that use a device.
''' </remarks>
Public Class Camera
    Implements IDisposable

#Region "Private Variables"
    ' Internal DX9 device.
    Private mobjDX9 As Direct3D.Device

    ' Camera's view matrix.
    Private mtypView As Matrix

    ' Camera's projection matrix.
    Private mtypProj As Matrix

    ' Camera's position.
    Private mtypPosition As Vector3

    ' Camera's lookat position.
    Private mtypLookAt As Vector3

    ' Camera's orientation.
    Private mtypOrientation As Vector3

    ' FOV in radians.
    Private msngFOV As Single

    ' Aspect Ratio.
    Private msngAspectRatio As Single

    ' Near plane.
    Private msngNearPlane As Single

    ' Far plane.
    Private msngFarPlane As Single

    ' Should we update the view matrix after changing settings?
    Private mblnAutoUpdateView As Boolean = True

    ' Should we update the projection matrix after changing settings?
    Private mblnAutoUpdateProjection As Boolean = True
#End Region

#Region "Rotation"
    ''' <summary>
    ''' Get the cameras rotation (that is to say, the rotation of the lookat position around the camera's position).
    ''' </summary>
    ''' <returns>Camera rotation on all the axis (XY, XZ and ZY), the lookat position is rotating relative to the position.</returns>
    Public Function GetRotation() As Vector3
        ' Each component is the angle of LookAt around Position in one plane, in whole degrees
        ' from 0 to 360. X comes from the ZY plane, Y from XZ and Z from XY. With the Reset
        ' defaults, Position (0,0,-100) and LookAt (0,0,0), this gives (0, 90, 0). The XY
        ' plane sees two equal points there and falls back to 0.
        Dim Result As New Vector3
        Result.X = GetRotation(Global.CALNOTIX.Libs.DX9Tools.Orientation.ZY)
        Result.Y = GetRotation(Global.CALNOTIX.Libs.DX9Tools.Orientation.XZ)
        Result.Z = GetRotation(Global.CALNOTIX.Libs.DX9Tools.Orientation.XY)
        Return Result
    End Function

    ''' <summary>
    ''' Get the camera's rotation on a given axis (that is to say, the angle of the lookat position around the position).
    ''' </summary>
    ''' <param name="Axis">Axis to get the rotation on.</param>
    ''' <returns>Angle of the lookat on the given axis.</returns>
    Public Function GetRotation(ByVal Axis As Orientation) As Integer
        ' Vector2 is a structure, so an Axis value that matches no case leaves both points at
        ' (0,0), and the result is 0.
        Dim XY1, XY2 As Vector2
        Select Case Axis
            ' The first component of each pair is the reference direction. XY measures from +X
            ' toward +Y, XZ from +X toward +Z, and ZY from +Z toward +Y.
            Case Global.CALNOTIX.Libs.DX9Tools.Orientation.XY
                XY1 = New Vector2(mtypPosition.X, mtypPosition.Y)
                XY2 = New Vector2(mtypLookAt.X, mtypLookAt.Y)
            Case Global.CALNOTIX.Libs.DX9Tools.Orientation.XZ
                XY1 = New Vector2(mtypPosition.X, mtypPosition.Z)
                XY2 = New Vector2(mtypLookAt.X, mtypLookAt.Z)
            Case Global.CALNOTIX.Libs.DX9Tools.Orientation.ZY
                XY1 = New Vector2(mtypPosition.Z, mtypPosition.Y)
                XY2 = New Vector2(mtypLookAt.Z, mtypLookAt.Y)
        End Select
        Dim Result As Integer
        ' GetAngle only yields the 0 to 90 reference angle, because it works on absolute
        ' differences. CorrectDegree then places that angle in the right quadrant.
        GetAngle(XY1, XY2, Result)
        Return CorrectDegree(XY1, XY2, Result)
    End Function

    ''' <summary>
    ''' Reference angle in whole degrees, 0 to 90, between the line from S to D and the first
    ''' axis. Example: S (0,0) and D (1,1) give Atan(1), which is 45.
    ''' </summary>
    Private Sub GetAngle(ByVal S As Vector2, ByVal D As Vector2, ByRef Ang As Integer)
        ' Single division by zero does not throw. A zero X difference with a nonzero Y
        ' difference gives Infinity, whose arc tangent is 90 degrees. Only S equal to D gives
        ' 0/0, which is NaN.
        Dim trad As Single = Math.Abs(D.Y - S.Y) / Math.Abs(D.X - S.X)
        ' Coincident points have no direction. Treating them as 0 keeps NaN out of the degree
        ' conversion and CInt.
        If Single.IsNaN(trad) Then trad = 0
        ' CInt rounds to the nearest integer and sends halves to even, so 22.5 becomes 22.
        Ang = CInt(Geometry.RadianToDegree(CSng(Math.Atan(trad))))
    End Sub

    ''' <summary>
    ''' Radian form of the same reference angle, not rounded. It has no NaN fallback, so
    ''' coincident points return NaN.
    ''' </summary>
    Private Function GetAngle(ByVal S As Vector2, ByVal D As Vector2) As Single
        Dim trad As Single = Math.Abs(D.Y - S.Y) / Math.Abs(D.X - S.X)
        Return CSng(Math.Atan(trad))
    End Function

    ''' <summary>
    ''' Maps the 0 to 90 reference angle onto 0 to 360 by the signs of D minus S. Examples with
    ''' a 45 degree angle: left and below gives 225, right and below gives 315, left and above
    ''' gives 135, and right and above stays 45.
    ''' </summary>
    Private Function CorrectDegree(ByVal S As Vector2, ByVal D As Vector2, ByVal Angle As Integer) As Integer
        ' Ties fall on the upper and right side: an equal Y counts as above and an equal X as
        ' right. So a point straight left gives 180, straight right gives 0, and straight
        ' below gives 360 - 90 = 270.
        If D.Y < S.Y Then
            If D.X < S.X Then
                Return Angle + 180
            Else
                ' A tiny negative Y difference whose reference angle rounds to 0 returns 360,
                ' so both 0 and 360 can appear.
                Return -Angle + 360
            End If
        Else
            If D.X < S.X Then
                Return -Angle + 180
            Else
                Return Angle
            End If
        End If
    End Function

    ''' <summary>
    ''' Same quadrant mapping, but for a reference angle given in radians, and it returns
    ''' degrees without rounding. Only the X and Y components of the vectors are compared; Z
    ''' plays no part.
    ''' </summary>
    Private Function CorrectDegree(ByVal S As Vector3, ByVal D As Vector3, ByVal Angle As Single) As Single
        If D.Y < S.Y Then
            If D.X < S.X Then
                Return Geometry.RadianToDegree(Angle) + 180
            Else
                Return -Geometry.RadianToDegree(Angle) + 360
            End If
        Else
            If D.X < S.X Then
                Return -Geometry.RadianToDegree(Angle) + 180
            Else
                Return Geometry.RadianToDegree(Angle)
            End If
        End If
    End Function

    ''' <summary>
    ''' Rotate the camera.  The lookat position is rotated around the camera's position.
    ''' </summary>
    ''' <param name="Rotation">The X, Y, and Z values that determine the rotation for each given axis.</param>
    ''' <param name="RotateOrientation">(Optional) Rotate the orientation as well?  Defaults to false.</param>
    ''' <remarks>Rotation is in degrees.</remarks>
    Public Sub Rotate(ByVal Rotation As Vector3, Optional ByVal RotateOrientation As Boolean = False)
        ' RotateAroundAxis takes radians.
        Rotation = New Vector3(Geometry.DegreeToRadian(Rotation.X), Geometry.DegreeToRadian(Rotation.Y), Geometry.DegreeToRadian(Rotation.Z))
        ' Rotate the lookat.
        mtypLookAt = MathHelpers.RotateAroundAxis(mtypPosition, mtypLookAt, Rotation)

        ' When false, the up vector keeps its old value while LookAt moves. A rotation that
        ' brings the view direction parallel to it leaves LookAtLH without a valid up axis.
        If RotateOrientation = True Then
            ' Rotate the Orientation, a direction, about the origin.
            mtypOrientation = MathHelpers.RotateAroundAxis(New Vector3, mtypOrientation, Rotation)
        End If

        ' Update the view.
        If mblnAutoUpdateView = True Then UpdateView()
    End Sub
#End Region

#Region "Construction"
    ''' <summary>
    ''' Initialize the camera.
    ''' </summary>
    ''' <remarks>You must set the DX9 device using the Device attribute.</remarks>
    Public Sub New()
        ' Reset settings.
        Reset(False)
    End Sub

    ''' <summary>
    ''' Initialize the camera.
    ''' </summary>
    ''' <param name="Graphics">DX9Graphics object, must be initialized.</param>
    Public Sub New(ByVal Graphics As DX9Graphics)
        ' Both checks run before the device is stored, so a failed construction leaves nothing
        ' half set.
        If Graphics Is Nothing Then Throw New ArgumentNullException("Graphics")
        If Graphics.Device Is Nothing Then Throw New ArgumentNullException("Graphics.Device")

        ' Set the DX9 device.
        mobjDX9 = Graphics.Device

        ' Reset settings.
        Reset(False)
    End Sub

    ''' <summary>
    ''' Initialize the camera.
    ''' </summary>
    ''' <param name="Device">DX9 device.</param>
    Public Sub New(ByVal Device As Direct3D.Device)
        ' With a device present, the following Reset applies both matrices at once. The
        ' AutoUpdate fields are already True from their initializers, so Reset(False) still
        ' updates.
        If Device Is Nothing Then Throw New ArgumentNullException("Device")

        ' Set the DX9 device.
        mobjDX9 = Device

        ' Reset settings.
        Reset(False)
    End Sub

    ''' <summary>
    ''' Reset camera settings.
    ''' </summary>
    ''' <param name="DoUpdate">(Optional) Update view and projection matrixes and apply them to the device, regardless
    ''' of the AutoUpdate properties.  Defaults to false.</param>
    Public Sub Reset(Optional ByVal DoUpdate As Boolean = False)
        ' Set default matrices
        mtypView = Matrix.Identity
        ' Identity stays only for a matrix whose auto flag is off while DoUpdate is false.
        ' Reset leaves both AutoUpdate flags as they are.
        mtypProj = Matrix.Identity

        ' Set default camera position, look at and orientation.
        mtypPosition = New Vector3(0, 0, -100)
        ' Default view looks from 100 units back on -Z toward the origin, well inside the far
        ' plane of 1000.
        mtypLookAt = New Vector3(0, 0, 0)
        ' Up is +Y. LookAtLH needs the up vector not to be parallel to LookAt minus Position,
        ' which here points along +Z.
        mtypOrientation = New Vector3(0, 1, 0)

        ' Create view matrix and apply if need be.
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()

        ' Default camera settings.
        msngFOV = Geometry.DegreeToRadian(90)
        ' Lens values must be assigned before the projection update below. On the first call
        ' they are still zero, and a zero aspect ratio or field of view would give a
        ' degenerate matrix. An aspect of 1 suits a square viewport; an 800 by 600 back buffer
        ' needs 800 / 600, about 1.333.
        msngAspectRatio = 1
        ' Near 1 and far 1000. Depth precision depends on the far to near ratio, so pushing
        ' the near plane toward zero costs precision.
        msngNearPlane = 1
        msngFarPlane = 1000

        ' Create projection matrix and apply if need be.
        If mblnAutoUpdateProjection = True Or DoUpdate = True Then UpdateProjection()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' View matrix.
    ''' </summary>
    ''' <value>Matrix, view matrix.</value>
    ''' <returns>Matrix.</returns>
    ''' <remarks>No checks are done here, so make sure it's what you want.  If not, call the UpdateView method
    ''' to regenerate the view matrix from the camera settings and apply it to the device.</remarks>
    Public Property View() As Matrix
        Get
            Return mtypView
        End Get
        Set(ByVal newValue As Matrix)
            ' Stored only. This class never sends it to the device, and the next UpdateView,
            ' including the automatic ones, replaces it with a matrix rebuilt from Position,
            ' LookAt and Orientation.
            mtypView = newValue
        End Set
    End Property

    ''' <summary>
    ''' Projection matrix.
    ''' </summary>
    ''' <value>Matrix, projection matrix.</value>
    ''' <returns>Matrix.</returns>
    ''' <remarks>No checks are done here, so make sure it's what you want.  If not, call the UpdateProjection method
    ''' to regenerate the projection matrix from the camera settings and apply it to the device.</remarks>
    Public Property Projection() As Matrix
        Get
            Return mtypProj
        End Get
        Set(ByVal newValue As Matrix)
            ' Stored only. The next UpdateProjection, including the automatic ones, replaces
            ' it with a matrix rebuilt from the lens settings.
            mtypProj = newValue
        End Set
    End Property

    ''' <summary>
    ''' Field of View.
    ''' </summary>
    ''' <value>Single, camera FOV.</value>
    ''' <returns>Single.</returns>
    ''' <remarks>Radians.</remarks>
    Public Property FieldOfView() As Single
        Get
            Return msngFOV
        End Get
        Set(ByVal newValue As Single)
            ' Radians, e.g. Math.PI / 2 for 90 degrees. Each auto-updating setter rebuilds the
            ' projection on its own. To change several lens values together, turn
            ' AutoUpdateProjection off and call UpdateProjection once.
            msngFOV = newValue
            If mblnAutoUpdateProjection = True Then UpdateProjection()
        End Set
    End Property

    ''' <summary>
    ''' Aspect ratio.
    ''' </summary>
    ''' <value>Single, camera's aspect ratio.</value>
    ''' <returns>Single.</returns>
    Public Property AspectRatio() As Single
        Get
            Return msngAspectRatio
        End Get
        Set(ByVal newValue As Single)
            ' Width divided by height of the viewport, e.g. 1024 / 768 = 1.333.
            msngAspectRatio = newValue
            If mblnAutoUpdateProjection = True Then UpdateProjection()
        End Set
    End Property

    ''' <summary>
    ''' Near plane.
    ''' </summary>
    ''' <value>Single, camera's near plane.</value>
    ''' <returns>Single.</returns>
    Public Property NearPlane() As Single
        Get
            Return msngNearPlane
        End Get
        Set(ByVal newValue As Single)
            ' Must stay above zero and below FarPlane. Equal planes divide by zero inside the
            ' projection, and a zero near plane maps every depth to the same value.
            msngNearPlane = newValue
            If mblnAutoUpdateProjection = True Then UpdateProjection()
        End Set
    End Property

    ''' <summary>
    ''' Far plane.
    ''' </summary>
    ''' <value>Single, camera's far plane.</value>
    ''' <returns>Single.</returns>
    Public Property FarPlane() As Single
        Get
            Return msngFarPlane
        End Get
        Set(ByVal newValue As Single)
            ' With auto update on, changing near and far one at a time can pass through an
            ' invalid pair. For example, raising near above the old far first builds a
            ' projection from that pair.
            msngFarPlane = newValue
            If mblnAutoUpdateProjection = True Then UpdateProjection()
        End Set
    End Property

    ''' <summary>
    ''' Camera position.
    ''' </summary>
    ''' <value>Vector3.</value>
    ''' <returns>Vector3, camera's position.</returns>
    ''' <remarks>To set specific values, use the SetPosition method.</remarks>
    Public Property Position() As Vector3
        Get
            Return mtypPosition
        End Get
        Set(ByVal newValue As Vector3)
            ' LookAtLH needs Position to differ from LookAt. Moving the camera onto its target
            ' with AutoUpdateView on builds a degenerate view at once.
            mtypPosition = newValue
            If mblnAutoUpdateView = True Then UpdateView()
        End Set
    End Property

    ''' <summary>
    ''' Set camera's Position part.
    ''' </summary>
    ''' <param name="What">SetVector enumerator, lets the Method know which part(s) to set: X, Y, Z.</param>
    ''' <param name="Value">Single, value.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetPosition(ByVal What As SetVector, ByVal Value As Single, Optional ByVal DoUpdate As Boolean = False)
        ' SetVector is tested as bit flags, so combined values write the same number to each
        ' chosen part. X Or Z with 5 sets X and Z to 5 and keeps Y. A value with none of the
        ' three bits changes nothing, but the view is still refreshed when the flag is on.
        If (What And SetVector.X) <> 0 Then mtypPosition.X = Value
        If (What And SetVector.Y) <> 0 Then mtypPosition.Y = Value
        If (What And SetVector.Z) <> 0 Then mtypPosition.Z = Value

        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's Position, X.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetPosition(ByVal X As Single, Optional ByVal DoUpdate As Boolean = False)
        ' Only X changes; Y and Z keep their values.
        mtypPosition.X = X
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's Position, XY.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="Y">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetPosition(ByVal X As Single, ByVal Y As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypPosition.X = X
        mtypPosition.Y = Y
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's Position, XYZ.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="Y">Single.</param>
    ''' <param name="Z">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetPosition(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypPosition.X = X
        mtypPosition.Y = Y
        mtypPosition.Z = Z
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Point camera is looking at (LookAt).
    ''' </summary>
    ''' <value>Vector3.</value>
    ''' <returns>Vector3, point camera is looking at.</returns>
    ''' <remarks>To set specific values, use the SetLookAt method.</remarks>
    Public Property LookAt() As Vector3
        Get
            Return mtypLookAt
        End Get
        Set(ByVal newValue As Vector3)
            ' Same constraint as Position: LookAt must differ from Position when the view is
            ' rebuilt.
            mtypLookAt = newValue
            If mblnAutoUpdateView = True Then UpdateView()
        End Set
    End Property

    ''' <summary>
    ''' Set camera's LookAt part.
    ''' </summary>
    ''' <param name="What">SetVector enumerator, lets the Method know which part(s) to set: X, Y, Z.</param>
    ''' <param name="Value">Single, value.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetLookAt(ByVal What As SetVector, ByVal Value As Single, Optional ByVal DoUpdate As Boolean = False)
        ' Same flag test as SetPosition; combined flags get the same value.
        If (What And SetVector.X) <> 0 Then mtypLookAt.X = Value
        If (What And SetVector.Y) <> 0 Then mtypLookAt.Y = Value
        If (What And SetVector.Z) <> 0 Then mtypLookAt.Z = Value

        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's LookAt, X.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetLookAt(ByVal X As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypLookAt.X = X
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's LookAt, XY.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="Y">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetLookAt(ByVal X As Single, ByVal Y As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypLookAt.X = X
        mtypLookAt.Y = Y
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's LookAt, XYZ.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="Y">Single.</param>
    ''' <param name="Z">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetLookAt(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypLookAt.X = X
        mtypLookAt.Y = Y
        mtypLookAt.Z = Z
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Camera orientation.
    ''' </summary>
    ''' <value>Vector3, camera orientation.</value>
    ''' <returns>Vector3.</returns>
    ''' <remarks>To set specific values, use the SetOrientation method.</remarks>
    Public Property Orientation() As Vector3
        Get
            Return mtypOrientation
        End Get
        Set(ByVal newValue As Vector3)
            ' This is the up vector handed to LookAtLH. It must not be zero or parallel to the
            ' view direction.
            mtypOrientation = newValue
            If mblnAutoUpdateView = True Then UpdateView()
        End Set
    End Property

    ''' <summary>
    ''' Set camera's Orientation part.
    ''' </summary>
    ''' <param name="What">SetVector enumerator, lets the Method know which part(s) to set: X, Y, Z.</param>
    ''' <param name="Value">Single, value.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetOrientation(ByVal What As SetVector, ByVal Value As Single, Optional ByVal DoUpdate As Boolean = False)
        ' Same flag test as SetPosition; combined flags get the same value.
        If (What And SetVector.X) <> 0 Then mtypOrientation.X = Value
        If (What And SetVector.Y) <> 0 Then mtypOrientation.Y = Value
        If (What And SetVector.Z) <> 0 Then mtypOrientation.Z = Value

        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's Orientation, X.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetOrientation(ByVal X As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypOrientation.X = X
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's Orientation, XY.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="Y">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetOrientation(ByVal X As Single, ByVal Y As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypOrientation.X = X
        mtypOrientation.Y = Y
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub

    ''' <summary>
    ''' Set camera's Orientation, XYZ.
    ''' </summary>
    ''' <param name="X">Single.</param>
    ''' <param name="Y">Single.</param>
    ''' <param name="Z">Single.</param>
    ''' <param name="DoUpdate">Bool (optional), update even if AutoUpdateView is false?  Defaults to false.</param>
    Public Overloads Sub SetOrientation(ByVal X As Single, ByVal Y As Single, ByVal Z As Single, Optional ByVal DoUpdate As Boolean = False)
        mtypOrientation.X = X
        mtypOrientation.Y = Y
        mtypOrientation.Z = Z
        If mblnAutoUpdateView = True Or DoUpdate = True Then UpdateView()
    End Sub
#End Region 'Properties

#Region "Update Methods"
    ''' <summary>
    ''' Regenerate view matrix from camera settings, applies to the device.
    ''' </summary>
    Public Sub UpdateView()
        ' Build the view matrix.
        mtypView = Matrix.LookAtLH(mtypPosition, mtypLookAt, mtypOrientation)

        ' Set it!
        If mobjDX9 IsNot Nothing Then mobjDX9.SetTransform(Direct3D.TransformType.View, mtypView)
    End Sub

    ''' <summary>
    ''' Regenerate projection matrix from camera settings, applies to the device.
    ''' </summary>
    Public Sub UpdateProjection()
        ' Build the projection matrix.
        mtypProj = Matrix.PerspectiveFovLH(msngFOV, msngAspectRatio, msngNearPlane, msngFarPlane)

        ' Set it!
        If mobjDX9 IsNot Nothing Then mobjDX9.SetTransform(Direct3D.TransformType.Projection, mtypProj)
    End Sub

    ''' <summary>
    ''' Regenerate view matrix and projection matrix from camera settings, applies to the device.
    ''' </summary>
    Public Sub UpdateVP()
        ' Runs both updates regardless of the AutoUpdate flags. Use it after changing settings
        ' with the flags off, or after assigning Device.
        UpdateView()
        UpdateProjection()
    End Sub
#End Region 'Methods

#Region "Misc Properties"
    ''' <summary>
    ''' Automatically update view matrix?
    ''' </summary>
    ''' <value>Boolean.</value>
    ''' <returns>Boolean.</returns>
    ''' <remarks>The UpdateView method is always called after one of the lookat stuff is changed if this is true.</remarks>
    Public Property AutoUpdateView() As Boolean
        Get
            Return mblnAutoUpdateView
        End Get
        Set(ByVal newValue As Boolean)
            ' Turning the flag back on rebuilds nothing. Changes made while it was off reach
            ' the device at the next setter call or UpdateView.
            mblnAutoUpdateView = newValue
        End Set
    End Property

    ''' <summary>
    ''' Automatically update projection matrix?
    ''' </summary>
    ''' <value>Boolean.</value>
    ''' <returns>Boolean.</returns>
    ''' <remarks>The UpdateProjection method is always called after one of the projection stuff is changed if this is true.</remarks>
    Public Property AutoUpdateProjection() As Boolean
        Get
            Return mblnAutoUpdateProjection
        End Get
        Set(ByVal newValue As Boolean)
            mblnAutoUpdateProjection = newValue
        End Set
    End Property

    ''' <summary>
    ''' DX9 device.
    ''' </summary>
    ''' <value>Direct3D.Device.</value>
    ''' <returns>Direct3D.Device.</returns>
    ''' <remarks>Set the device that the Camera class will affect.</remarks>
    Public Property Device() As Direct3D.Device
        Get
            Return mobjDX9
        End Get
        Set(ByVal Value As Direct3D.Device)
            ' Assigning a device does not push the current matrices to it. Nothing is
            ' accepted; updates then compute the matrices but skip SetTransform.
            mobjDX9 = Value
        End Set
    End Property
#End Region 'Misc Properties

#Region "Destruction"
    ''' <summary>
    ''' Dispose of class.
    ''' </summary>
    ''' <remarks>Just removes the DX9 device.</remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the reference is dropped; the device is not disposed here and stays with its
        ' creator. The camera remains usable afterwards, computing matrices without applying
        ' them.
        Try
            ' Remove the dx9 device reference.
            mobjDX9 = Nothing
        Catch ex As Exception
            ' Just ignore it.
        End Try
    End Sub
#End Region
End Class
