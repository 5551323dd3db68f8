Imports System.Runtime.InteropServices

''' <summary>
''' The three GUIDs below give this class its COM identity. Registered COM clients depend on
''' these values staying the same.
''' </summary>
<ComClass(PingPong.ClassId, PingPong.InterfaceId, PingPong.EventsId)> _
Public Class PingPong

#Region "COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces.
   Public Const ClassId As String = "897AD5EB-02FC-4F42-9BCC-A28826C0DF26"
   Public Const InterfaceId As String = "58ACC22F-F8E3-425F-BFB6-FF985384FCD8"
   Public Const EventsId As String = "03E713D8-49B0-40A0-A3F6-3740F8DADAD6"
#End Region

#Region "PingPong Class Members"

   ' NOTE: COM classes must have a public NEW() constructor.

   '//IF: Our variables used to hold all the data...
   Protected msinMin As Single
   Protected msinMax As Single
   Protected msinValue As Single
   Protected msinStepValue As Single
   Protected menuDirection As CALNOTIX.Libs.GameToolsR2.Direction

   '//IF: Flags
   Protected mblnDoWrap As Boolean

   '//IF: Public Properties used to expose the properties...
   Public Property Direction() As CALNOTIX.Libs.GameToolsR2.Direction
      Get
         Return menuDirection
      End Get

      Set(ByVal Value As CALNOTIX.Libs.GameToolsR2.Direction)
         menuDirection = Value
      End Set
   End Property

   '//IF: The Min Value of the bounce..
   Public Property Min() As Single
      Get
         Return msinMin
      End Get

      Set(ByVal Value As Single)
         ' The setters do no checking, so Min, Max and StepValue set here bypass the
         ' constructor's bound checks.
         msinMin = Value
      End Set
   End Property

   '//IF: The Max Value of the bounce..
   Public Property Max() As Single
      Get
         Return msinMax
      End Get

      Set(ByVal Value As Single)
         msinMax = Value
      End Set
   End Property

   '//IF: The stepping value used...
   Public Property StepValue() As Single
      Get
         Return msinStepValue
      End Get

      Set(ByVal Value As Single)
         msinStepValue = Value
      End Set
   End Property

#End Region

   ' Class constructors...
   Public Sub New()
      MyBase.New()
      '//IF: Set some defaults....
      mblnDoWrap = False
   End Sub

   ''' <summary>Creates a new instance of the PingPong class.</summary>
   ''' <param name="Min">The Minimum range, if this value is higher then Max, Max takes
   ''' the value of Min.</param>
   ''' <param name="Max">The Maximum range, if this value is lower then Min, Min takes
   ''' the value of Max.</param>
   ''' <param name="StartValue">Where the object will start, must be between Min and Max.</param>
   ''' <param name="StepValue">The increment in which the value will be increased or
   ''' decreased, must not be bigger then the difference between Max and Min.</param>
   ''' <param name="StartDirection">The direction which the value will bounce initially.</param>
   ''' <param name="DoWrap">IF this is true and the value exceeds it bounds, it will wrap
   ''' the difference between the value it hit and the Maximum bounds, if it is set to
   ''' false, it will set the value to the bounds it hit, losing the difference.</param>
   ''' <remarks>Threading is NOT enabled in this object, synchronization procedures must be
   ''' done at the user level. This is done for purposes of speed.</remarks>
   Public Sub New(ByVal Min As Single, _
                  ByVal Max As Single, _
                  ByVal StartValue As Single, _
                  ByVal StepValue As Single, _
                  ByVal StartDirection As CALNOTIX.Libs.GameToolsR2.Direction, _
                  Optional ByVal DoWrap As Boolean = False)
      MyClass.New()
      '//IF: Verify the values have no conflicts....
      If (Max < Min) Then Max = Min
      If (Min > Max) Then Min = Max
      ' mblnDoWrap is still False here because DoWrap is stored only at the end, so these
      ' checks run whatever DoWrap is passed.
      If (StartValue < Min) And (mblnDoWrap = False) Then Throw New ArgumentException("Start value is less then minimum bounds!", "StartValue")
      If (StartValue > Max) And (mblnDoWrap = False) Then Throw New ArgumentException("Start value is greater then maximum bounds!", "StartValue")
      ' The step may be at most Max - Min. For example, Min 0, Max 10 and Step 12 throws.
      If (StepValue > (Max - Min)) And (mblnDoWrap = False) Then Throw New ArgumentException("Step value is greater then bounds!", "StepValue")

      ' The fields are assigned only after every check passes, so a thrown exception leaves the
      ' defaults in place.
      msinMin = Min
      msinMax = Max
      msinStepValue = StepValue
      msinValue = StartValue
      menuDirection = StartDirection
      mblnDoWrap = DoWrap
   End Sub

   ''' <summary>This is the value that is being bounced.</summary>
   Public Property Value() As Single
      Get
         Return msinValue
      End Get

      Set(ByVal Value As Single)
         msinValue = Value
      End Set
   End Property

   ''' <summary>The value of DoWrap</summary>
   Public Property DoWrap() As Boolean
      Get
         Return mblnDoWrap
      End Get

      Set(ByVal Value As Boolean)
         mblnDoWrap = Value
      End Set
   End Property

   ''' <summary>
   ''' Moves Value one step in the current direction and reverses the direction once a bound is
   ''' passed. With DoWrap the overshoot is reflected back inside the range. For example, Max 10,
   ''' Value 9 and Step 3 gives 12, which becomes 10 - 2 = 8. Without DoWrap it is clamped to 10.
   ''' </summary>
   Public Overridable Sub Update()

      ' Any other Direction value leaves Value unchanged.
      Select Case menuDirection

         Case Direction.TowardsMax
            '//IF: Increment the value....
            msinValue += msinStepValue
            '//IF: Check to see if we have hit the bounds.....
            If (msinValue > msinMax) Then
               '//IF: Check to see if we need to wrap, and if so,
               '//IF: set the value to the difference, if not,
               '//IF: Set it to the max.
               msinValue = IIf(mblnDoWrap, (msinMax - (msinValue - msinMax)), msinMax)
               '//IF: reverse the direction...
               menuDirection = Direction.TowardsMin
            End If

         ' Mirror of the case above. For example, Min 0, Value 1 and Step 3 gives -2, which
         ' becomes 0 + 2 = 2 with DoWrap, or 0 without it.
         Case Direction.TowardsMin
            '//IF: Decrement the value....
            msinValue -= msinStepValue
            '//IF: Check to see if we have hit the bounds.....
            If (msinValue < msinMin) Then
               '//IF: Check to see if we need to wrap, and if so,
               '//IF: set the value to the difference, if not,
               '//IF: Set it to the min.
               msinValue = IIf(mblnDoWrap, (msinMin + (msinMin - msinValue)), msinMin)
               '//IF: reverse the direction...
               menuDirection = Direction.TowardsMax
            End If
      End Select
   End Sub

End Class
