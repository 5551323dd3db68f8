Imports Microsoft.DirectX

''' <summary>This class implements the ParticleArray in a
''' box format. You can specify the bounds in this object.</summary>
Public Class ParticleBox : Inherits CALNOTIX.Libs.GameToolsR2.ParticleArray

   '//IF: Used to place the box..
   Protected mobjCenter As Vector3

   ''' <summary>Defines the size of the box.</summary>
   Protected mobjMin As Vector3
   ''' <summary>
   ''' RandomizeParticles uses only Max - Min as a size. Particles are placed from Center to
   ''' Center + (Max - Min), not between Min and Max.
   ''' </summary>
   Protected mobjMax As Vector3

   ''' <summary>Defines the inner bounds of the box. In
   ''' other words, the object will not be created within
   ''' the box designated by these coords.</summary>
   Protected mobjInnerMin As Vector3
   Protected mobjInnerMax As Vector3

   Public Sub New()
      MyBase.New()
   End Sub

   ''' <summary>Defines the min bounds of the outer box.</summary>
   Public Property Min() As Vector3
      Get
         Return mobjMin
      End Get

      Set(ByVal Value As Vector3)
         '//IF: Verify this is not higher then max..
         If Value.X > mobjMax.X Then Throw New ArgumentOutOfRangeException("Value.X")
         ' Each axis is checked against the current Max, so on a new object with a zero Max, no
         ' component of Min may be positive. When raising both bounds, set Max first.
         If Value.Y > mobjMax.Y Then Throw New ArgumentOutOfRangeException("Value.Y")
         If Value.Z > mobjMax.Z Then Throw New ArgumentOutOfRangeException("Value.Z")
         mobjMin = Value
      End Set
   End Property

   ''' <summary>Defines the max bounds of the outer box.</summary>
   Public Property Max() As Vector3
      Get
         Return mobjMax
      End Get

      Set(ByVal Value As Vector3)
         '/IIF: Verify this is not lower then min...
         If Value.X < mobjMin.X Then Throw New ArgumentOutOfRangeException("Value.X")
         ' Each axis is checked against the current Min, so when lowering both bounds, set Min
         ' first. For example, with Min (0,0,0), setting Max to (-1,0,0) throws.
         If Value.Y < mobjMin.Y Then Throw New ArgumentOutOfRangeException("Value.Y")
         If Value.Z < mobjMin.Z Then Throw New ArgumentOutOfRangeException("Value.Z")
         '//IF: ASSIGN
         mobjMax = Value
      End Set
   End Property

   ''' <summary>Defines the inner min bound of the box.</summary>
   Public Property InnerMin() As Vector3
      Get
         Return mobjInnerMin
      End Get

      Set(ByVal Value As Vector3)
         '//IF: Check with mobjInnerMax, make sure min is LOWER
         '//IF: or equal then max
         If Value.X > mobjInnerMax.X Then Throw New ArgumentOutOfRangeException("Value.X")
         ' InnerMin must lie between Min and InnerMax on every axis. InnerMax starts at zero,
         ' so a positive InnerMin needs InnerMax set before it.
         If Value.Y > mobjInnerMax.Y Then Throw New ArgumentOutOfRangeException("Value.Y")
         If Value.Z > mobjInnerMax.Z Then Throw New ArgumentOutOfRangeException("Value.Z")
         '//IF: and with mobjMin, make sure the inner min dose not
         '//IF: exceed the  outer min
         If Value.X < mobjMin.X Then Throw New ArgumentOutOfRangeException("Value.X")
         If Value.Y < mobjMin.Y Then Throw New ArgumentOutOfRangeException("Value.Y")
         If Value.Z < mobjMin.Z Then Throw New ArgumentOutOfRangeException("Value.Z")
         '//IF: Assign it..
         mobjInnerMin = Value
      End Set
   End Property

   ''' <summary>Defines the inner Max bounds of the box.</summary>
   Public Property InnerMax() As Vector3
      Get
         Return mobjInnerMax
      End Get

      Set(ByVal Value As Vector3)
         '//IF: Check with mobjInnerMin, make sure min is HIGEHR
         '//IF: or equal then inner min
         If Value.X < mobjInnerMin.X Then Throw New ArgumentOutOfRangeException("Value.X")
         ' InnerMax must lie between InnerMin and Max on every axis. Set the outer bounds
         ' before the inner ones, or these checks compare against stale values.
         If Value.Y < mobjInnerMin.Y Then Throw New ArgumentOutOfRangeException("Value.Y")
         If Value.Z < mobjInnerMin.Z Then Throw New ArgumentOutOfRangeException("Value.Z")
         '//IF: and with mobjMAx, make sure the inner max dose not
         '//IF: exceed the  outer max
         If Value.X > mobjMax.X Then Throw New ArgumentOutOfRangeException("Value.X")
         If Value.Y > mobjMax.Y Then Throw New ArgumentOutOfRangeException("Value.Y")
         If Value.Z > mobjMax.Z Then Throw New ArgumentOutOfRangeException("Value.Z")
         '//IF: Assign it..
         mobjInnerMax = Value
      End Set
   End Property

   ''' <summary>
   ''' Fills slots StartIndex through StartIndex + Count - 1 with Center plus a random offset
   ''' inside the box size. For example, Min (-1,-1,-1), Max (1,1,1) and Center (5,0,0) put X
   ''' between 5 and 7. No particle stands for a point strictly inside InnerMin to InnerMax.
   ''' </summary>
   Public Overrides Sub RandomizeParticles(ByVal StartIndex As Integer, _
                                           ByVal Count As Integer, _
                                           ByVal RandomSeed As Single)
      Dim vecRange As Vector3
      Dim Counter As Integer
      Dim vecDisp As Vector3
      Dim vecPoint As Vector3
      '//IF: Check for error conditions.....................................
      If (StartIndex < 0) Then Throw New ArgumentOutOfRangeException("StartIndex")
      If (StartIndex > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("StartIndex")
      If ((Count - 1) > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("Count")
      If (Count < 1) Then Throw New ArgumentOutOfRangeException("Count")
      If ((StartIndex + Count - 1) > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("Count")
      '//IF: End checks....................................................

      '//IF: Create the range vector....
      vecRange = New Vector3(mobjMax.X - mobjMin.X, _
                             mobjMax.Y - mobjMin.Y, _
                             mobjMax.Z - mobjMin.Z)

      '//IF: Randmize the seed....
      Call Randomize(RandomSeed)

      For Counter = StartIndex To StartIndex + Count - 1
         ' The offset is drawn again while Min + offset lies strictly inside the inner box.
         Do
            '//IF: Create a random vector....
            vecDisp = New Vector3
            With vecDisp
               ' Rnd is in [0, 1), so an offset can reach the lower face of the range but never
               ' the full range value.
               .X = vecRange.X * Rnd()
               .Y = vecRange.Y * Rnd()
               .Z = vecRange.Z * Rnd()
            End With
            vecPoint = Vector3.Add(mobjMin, vecDisp)
         Loop While vecPoint.X > mobjInnerMin.X And vecPoint.X < mobjInnerMax.X And _
                    vecPoint.Y > mobjInnerMin.Y And vecPoint.Y < mobjInnerMax.Y And _
                    vecPoint.Z > mobjInnerMin.Z And vecPoint.Z < mobjInnerMax.Z

         '//IF: Add this to the center...
         mobjParticles(Counter) = Vector3.Add(vecDisp, mobjCenter)
      Next Counter
   End Sub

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

   ''' <summary>
   ''' Adds the same offset to Center and to every particle. The particle array must already
   ''' exist (SetParticleCount).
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
