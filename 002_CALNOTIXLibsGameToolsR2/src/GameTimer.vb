Imports System.Runtime.InteropServices

''' <summary>Instances of this class can be used to calculate
''' timing information.</summary>
<ComClass(GameTimer.ClassId, GameTimer.InterfaceId, GameTimer.EventsId)> _
Public Class GameTimer

#Region "COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces.
   Public Const ClassId As String = "FA355364-E0B2-45F0-B12D-2CF6B00C09A4"
   Public Const InterfaceId As String = "83E1ACD8-31D8-4AB7-B3A9-8929F711241E"
   Public Const EventsId As String = "A269A864-CB3E-4226-A642-E4F452316F78"
#End Region

   Protected mlngLastCapturedTime As Long

   ''' <summary>
   ''' DateTime ticks of 100 ns from the local clock. MilliToTicks and TicksToMilli use the same
   ''' unit.
   ''' </summary>
   Public Overridable Function GetCurrentTime() As Long
      Return Now.Ticks
   End Function

   Public Overridable ReadOnly Property LastCapturedTime() As Long
      Get
         Return mlngLastCapturedTime
      End Get
   End Property

   Public Overridable Sub CaptureTime()
      mlngLastCapturedTime = Now.Ticks
   End Sub

   ''' <summary>
   ''' There are 10,000 ticks in a millisecond, so 1000 ms gives 10,000,000 ticks.
   ''' </summary>
   Public Shared Function MilliToTicks(ByVal Milliseconds As Long) As Long
      Return (Milliseconds * 10000)
   End Function

   ''' <summary>
   ''' Integer division truncates, so 19,999 ticks gives 1 ms.
   ''' </summary>
   Public Shared Function TicksToMilli(ByVal Ticks As Long) As Long
      Return (Ticks \ 10000)
   End Function

   Public Sub New()
      MyBase.New()
      ' Capturing here means LastCapturedTime is valid before the first CaptureTime call.
      mlngLastCapturedTime = Now.Ticks
   End Sub

End Class
