Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

''' <summary>This is a specific ParticleArray set up in the shape of a sphere.</summary>
Public Class ParticleSphere : Inherits CALNOTIX.Libs.GameToolsR2.ParticleArray

   '//IF: Properties for this particular class
   Protected mobjCenter As Vector3                                    ' The center of the sphere.
   Protected msngMin As Single                                      ' The Min distance the object can be created from the center.
   Protected msngMax As Single                                      ' The Max distance the object can be created from the center.

   Public Sub New()
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Fills slots StartIndex through StartIndex + Count - 1 with points between Min and Max away
   ''' from Center, each in a random direction. An out-of-range StartIndex or Count throws before
   ''' any slot is touched.
   ''' </summary>
   Public Overrides Sub RandomizeParticles(ByVal StartIndex As Integer, _
                                           ByVal Count As Integer, _
                                           ByVal RandomSeed As Single)
      '//IF: Check for error conditions.....................................
      If (StartIndex < 0) Then Throw New ArgumentOutOfRangeException("StartIndex")
      If (StartIndex > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("StartIndex")
      If ((Count - 1) > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("Count")
      If (Count < 1) Then Throw New ArgumentOutOfRangeException("Count")
      If ((StartIndex + Count - 1) > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("Count")
      '//IF: End checks....................................................

      Dim sngDistRange As Single = msngMax - msngMin
      ' The distance is Min plus a fraction of the range. For example, Min 2, Max 5 and Rnd 0.5
      ' gives 3.5.
      Dim sngDisp As Single
      Dim vecDisp As Vector3
      Dim Counter As Integer

      '//IF: Randmize the seed....
      Call Randomize(RandomSeed)

      '//IF: Run through the list...
      For Counter = StartIndex To StartIndex + Count - 1

         '//IF: Get a random rotation.....
         vecDisp = New Vector3
         With vecDisp
            ' Rnd is in [0, 1), so each angle is in degrees from 0 up to just under 359.
            ' Displacement converts them to radians.
            .X = 359 * Rnd()
            .Y = 359 * Rnd()
            .Z = 359 * Rnd()
         End With

         '//IF: get the random dist now....
         sngDisp = msngMin + (sngDistRange * Rnd())

         '//IF: Create the particle...
         mobjParticles(Counter) = Vector3.Add(Displacement(vecDisp, sngDisp), mobjCenter)
      Next Counter

   End Sub

   ''' <summary>
   ''' Sets a translation of Dist along X and then multiplies by the yaw/pitch/roll rotation. The
   ''' translation row (M41..M43) ends up holding the rotated offset, whose length is still Dist.
   ''' </summary>
   Private Function Displacement(ByVal Rotation As Vector3, _
                                 ByVal Dist As Single) As Vector3
      '//IF: Move dist from center in direction of Rotation......
      '//IF: Always start with identity.
      Dim mtxMat As Matrix = Matrix.Identity
      '//IF: Translate our disp....
      mtxMat.Translate(Dist, 0, 0)
      '//IF: multiply the rotation...
      mtxMat.Multiply(Matrix.RotationYawPitchRoll(Geometry.DegreeToRadian(Rotation.X), _
                                                  Geometry.DegreeToRadian(Rotation.Y), _
                                                  Geometry.DegreeToRadian(Rotation.Z)))
      '//IF: Create a vector from the matrix....
      Dim vecResult As New Vector3(mtxMat.M41, mtxMat.M42, mtxMat.M43)

      '//IF: Return the result
      Return vecResult
   End Function

   ''' <summary>
   ''' Setting Center does not move particles already placed. Use MoveCenter to shift them
   ''' together.
   ''' </summary>
   Public Property Center() As Vector3
      Get
         Return mobjCenter
      End Get

      Set(ByVal Value As Vector3)
         mobjCenter = Value
      End Set
   End Property

   Public Property Max() As Single
      Get
         Return msngMax
      End Get

      Set(ByVal Value As Single)
         msngMax = Value
      End Set
   End Property

   Public Property Min() As Single
      Get
         Return msngMin
      End Get

      Set(ByVal Value As Single)
         msngMin = Value
      End Set
   End Property

   ''' <summary>
   ''' Adds the same offset to Center and to every particle, so their layout relative to Center
   ''' is kept. The particle array must already exist (SetParticleCount).
   ''' </summary>
   Public Sub MoveCenter(ByVal Value As Vector3)
      Dim lngIndex As Integer

      '//IF: Update Center....
      mobjCenter.X += Value.X
      mobjCenter.Y += Value.Y
      mobjCenter.Z += Value.Z

      '//IF: Update the particles....
      For lngIndex = mobjParticles.GetLowerBound(0) To mobjParticles.GetUpperBound(0)
         mobjParticles(lngIndex).X += Value.X
         mobjParticles(lngIndex).Y += Value.Y
         mobjParticles(lngIndex).Z += Value.Z
      Next lngIndex
   End Sub

End Class
