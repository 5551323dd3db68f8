Imports System.Runtime.InteropServices

''' <summary>
''' Runs one way only and never changes direction. With DoLoop, passing a bound jumps to the
''' opposite bound instead of bouncing back.
''' </summary>
Public Class Looping : Inherits CALNOTIX.Libs.GameToolsR2.PingPong

#Region "Class Properites"

   Protected mblnDoLoop As Boolean
   Public Property DoLoop() As Boolean
      Get
         Return mblnDoLoop
      End Get

      Set(ByVal Value As Boolean)
         mblnDoLoop = Value
      End Set
   End Property

#End Region

   ' Class constructors...
   Public Sub New()
      '//IF: Call the base...
      MyBase.New()
      '//IF: Set Default wrap to false..
      mblnDoLoop = False
   End Sub

   ''' <summary>
   ''' No DoWrap is passed, so the base starts with DoWrap False.
   ''' </summary>
   Public Sub New(ByVal Min As Single, _
                  ByVal Max As Single, _
                  ByVal StartValue As Single, _
                  ByVal StepValue As Single, _
                  ByVal StartDirection As CALNOTIX.Libs.GameToolsR2.Direction)
      '//IF: Call the base...
      MyBase.New(Min, Max, StartValue, StepValue, StartDirection)
      '//IF: Set Default wrap to false..
      mblnDoLoop = False
   End Sub

   ''' <summary>This is true if the looping has reached the end of the show</summary>
   Public ReadOnly Property IsDone() As Boolean
      Get
         '//IF: If we own't wrap then this is true when value passes the bound it runs towards
         If mblnDoLoop = True Then Return False
         If menuDirection = Direction.TowardsMin Then Return (msinValue <= msinMin)
         Return (msinValue >= msinMax)
      End Get
   End Property

   ''' <summary>
   ''' Without DoLoop the value keeps moving past the bound with no clamp. For example, Min 0,
   ''' Max 10, Value 9 and Step 3 gives 12, which becomes 0 + 2 = 2 with DoWrap, or 0 without it.
   ''' </summary>
   Public Overrides Sub Update()
      '//IF: Keep it SIMPLE
      Select Case menuDirection
         Case Direction.TowardsMax

            '//IF: Increment the value....
            msinValue += msinStepValue

            '//IF: Check for wrap....
            If mblnDoLoop And (msinValue > msinMax) Then
               '//IF: Wrap it....
               msinValue = IIf(mblnDoWrap, msinMin + (msinValue - msinMax), msinMin)
            End If

         Case Direction.TowardsMin

            '//IF: Decrement the value....
            msinValue -= msinStepValue

            '//IF: Check for wrap....
            If mblnDoLoop And (msinValue < msinMin) Then
               '//IF: Wrap it....
               msinValue = IIf(mblnDoWrap, msinMax - (msinMin - msinValue), msinMax)
            End If
      End Select

   End Sub

End Class
