Imports Microsoft.DirectX

''' <summary>
''' Base for the particle generators. It owns the position array, and subclasses decide where
''' RandomizeParticles places points.
''' </summary>
Public MustInherit Class ParticleArray : Implements IParticleArray

   ''' <summary>
   ''' Set only by SetParticleCount, where it equals the array length.
   ''' </summary>
   Protected mintNumberOfParticles As Integer
   Protected mobjParticles() As Vector3

   ''' <summary>This will randomize the location of all the particles.</summary>
   ''' <param name="StartIndex">The first one to start with.</param>
   ''' <param name="Count">the number of particles to set.</param>
   ''' <param name="RandomSeed">A Single to randomize the starting seed.</param>
   Public MustOverride Sub RandomizeParticles(ByVal StartIndex As Integer, _
                                              ByVal Count As Integer, _
                                              ByVal RandomSeed As Single) Implements IParticleArray.RandomizeParticles

   Public Sub New()
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Seeds from the clock, so calls made at different times get different seeds.
   ''' </summary>
   Public Sub RandomizeParticles(ByVal StartIndex As Integer, _
                                 ByVal Count As Integer) Implements IParticleArray.RandomizeParticles
      '//IF: Route to new method (KISS Principle)
      Call RandomizeParticles(StartIndex, Count, Now.Ticks)
   End Sub

   ''' <summary>
   ''' Covers the whole array. With zero particles this passes Count 0, which the overrides
   ''' reject by throwing.
   ''' </summary>
   Public Sub RandomizeParticles(ByVal RandomSeed As Single) Implements IParticleArray.RandomizeParticles
      '//IF: Route to new method (KISS Principle)
      Call RandomizeParticles(0, mintNumberOfParticles, RandomSeed)
   End Sub

   Public Sub RandomizeParticles() Implements IParticleArray.RandomizeParticles
      '//IF: Route to new method (KISS Principle)
      Call RandomizeParticles(0, mintNumberOfParticles, Now.Ticks)
   End Sub

   ''' <summary>This returns the particle count.</summary>
   Public ReadOnly Property NumberOfParticles() As Integer Implements IParticleArray.NumberOfParticles
      Get
         Return mintNumberOfParticles
      End Get
   End Property

   ''' <summary>
   ''' A negative Count throws. Count 0 leaves an empty array with upper bound -1. With
   ''' PreserveExisting, the first positions up to the smaller of the old and new sizes are kept,
   ''' and any new slots are zero vectors.
   ''' </summary>
   Public Sub SetParticleCount(ByVal Count As Integer, _
                   Optional ByVal PreserveExisting As Boolean = True) Implements IParticleArray.SetParticleCount
      '//IF: Verify we have a valid range....
      If (Count < 0) Then Throw New ArgumentOutOfRangeException("Count")
      '//IF: Are we going to preserve any current ones?...
      If PreserveExisting Then
         '//IF: We are, preserve the old ones....
         ReDim Preserve mobjParticles(Count - 1)
      Else
         '//IF: We not going to preserve any....wipe out the ocld buffer....
         mobjParticles = New Vector3(Count - 1) {}
      End If

      '/IIF: Assign the num of particles...
      mintNumberOfParticles = Count

   End Sub

   ''' <summary>This retrieves the value at the given index.</summary>
   Public Property Particles(ByVal Index As Integer) As Vector3
      Get
         '//IF: Verify the index is with in range....
         If Index < 0 Then Throw New ArgumentOutOfRangeException("Index")
         ' Valid indices are 0 through NumberOfParticles - 1, checked on both get and set.
         If Index > mintNumberOfParticles - 1 Then Throw New ArgumentOutOfRangeException("Index")
         '//IF: We are all set.....assign it.....
         Return mobjParticles(Index)
      End Get

      Set(ByVal Value As Vector3)
         '//IF: Verify the index is with in range....
         If Index < 0 Then Throw New ArgumentOutOfRangeException("Index")
         If Index > mintNumberOfParticles - 1 Then Throw New ArgumentOutOfRangeException("Index")
         '//IF: We are all set.....assign it.....
         mobjParticles(Index) = Value
      End Set

   End Property

   ''' <summary>This will return the entire array as is.</summary>
   Public Function GetParticles() As Vector3() Implements IParticleArray.GetParticles
      ' Returns the internal array itself, so writes through it change the particles. It is
      ' Nothing before SetParticleCount is first called.
      Return mobjParticles
   End Function

   ''' <summary>This will return an array with the specified particles in it.</summary>
   ''' <param name="StartIndex">The first index of the first particle to be retrieved.</param>
   ''' <param name="Count">The total number of particles to be returned.</param>
   Public Function GetParticles(ByVal StartIndex As Integer, ByVal Count As Integer) As Vector3() Implements IParticleArray.GetParticles
      '//IF: Define our vars....
      Dim return_array(0) As Vector3
      Dim Counter As Integer

      '//IF: Check for error conditions.....................................
      If (StartIndex < 0) Then Throw New ArgumentOutOfRangeException("StartIndex")
      ' The same range checks as RandomizeParticles are applied before any element is read.
      If (StartIndex > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("StartIndex")
      If ((Count - 1) > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("Count")
      If (Count < 1) Then Throw New ArgumentOutOfRangeException("Count")
      If ((StartIndex + Count - 1) > mintNumberOfParticles - 1) Then Throw New ArgumentOutOfRangeException("Count")
      '//IF: End checks....................................................

      '//IF: Assign the first one....
      return_array(0) = mobjParticles(StartIndex)
      '//IF: Are we doing more then one...if so, loop them..
      If Count > 1 Then
         '//IF: Loop through the rest and add them....
         For Counter = StartIndex + 1 To StartIndex + Count - 1
            '//IF: Make room for the next one.....
            ReDim Preserve return_array(return_array.Length)
            ' The result grows by one element per particle copied and ends with Count elements,
            ' starting at index 0. For example, StartIndex 2 and Count 3 copies slots 2, 3 and
            ' 4.
            return_array(return_array.Length - 1) = mobjParticles(Counter)
         Next
      End If

      '//IF: Return the result
      Return return_array
   End Function

End Class
