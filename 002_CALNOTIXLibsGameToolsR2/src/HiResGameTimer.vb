Imports System.ComponentModel

''' <summary>Class that manages high resulution game timer.</summary>
Public Class HiResGameTimer : Inherits CALNOTIX.Libs.GameToolsR2.GameTimer

   ''' <summary>
   ''' Counts per second of the performance counter, set once by the constructor and used to turn
   ''' counts into seconds.
   ''' </summary>
   Dim mlngFrequency As Long = 0

   '//IF: Used for QueryPerformance API....
   Private Declare Auto Sub QueryPerformanceCounter Lib "Kernel32.dll" (ByRef lpPerformanceCount As Long)

   '//IF: Used for QueryPerformance API....
   Private Declare Auto Function QueryPerformanceFrequency Lib "Kernel32.dll" (ByRef lpFrequency As Long) As Boolean

   ''' <summary>Create a new instance of the HiResGameTimer class.</summary>
   Public Sub New()
      '//IF: Call base class constructor....
      MyBase.New()

      '//IF: Capture current time....
      QueryPerformanceCounter(mlngLastCapturedTime)

      '//IF: Get timer frequency....
      If (QueryPerformanceFrequency(mlngFrequency) = False) Then
         '//IF: We got call back failure....throw new Win32 error....
         Throw New Win32Exception()
      End If
   End Sub

   Public ReadOnly Property Duration() As Double

      Get
         Dim lngCurrent As Long
         QueryPerformanceCounter(lngCurrent)
         ' Seconds since the last capture. For example, 1,500,000 counts elapsed at a frequency
         ' of 3,000,000 gives 0.5.
         Return (lngCurrent - mlngLastCapturedTime) / mlngFrequency
      End Get

   End Property

   Public Overridable ReadOnly Property Frequency() As Long

      Get
         Return mlngFrequency
      End Get

   End Property

   ''' <summary>
   ''' Returns raw performance counter counts, not DateTime ticks, so divide by Frequency rather
   ''' than using TicksToMilli.
   ''' </summary>
   Public Overrides Function GetCurrentTime() As Long
      Dim lngCurrent As Long

      QueryPerformanceCounter(lngCurrent)

      Return lngCurrent
   End Function

   Public Overrides Sub CaptureTime()
      QueryPerformanceCounter(mlngLastCapturedTime)
   End Sub

End Class
