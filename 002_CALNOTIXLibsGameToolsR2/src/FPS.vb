Imports System.Runtime.InteropServices

''' <summary>Used to get the FPS stats of your program.</summary>
<ComClass(FPS.ClassId, FPS.InterfaceId, FPS.EventsId)> _
Public Class FPS

#Region "Private Members"

   ''' <summary>
   ''' Uses DateTime ticks, which matches the MilliToTicks(1000) window in NewFrame.
   ''' </summary>
   Private mobjTimer As GameTimer
   Private mlngFPS As Long
   Private mlngCount As Long
   Private mlngAverageFPSTotal As Long
   Private mlngAverageCount As Long

#End Region

#Region "Public COM GUIDs"
   ' These  GUIDs provide the COM identity for this class 
   ' and its COM interfaces.
   Public Const ClassId As String = "83D3B2EF-28BE-493B-A648-3D79591CF3EA"
   Public Const InterfaceId As String = "5AA03E73-7D80-4D5A-B2ED-BE814E3002A9"
   Public Const EventsId As String = "95494DB0-5D15-4774-9AD8-D0217DB9490B"
#End Region

   ''' <summary>Returns the number of frames per second.</summary>
   Public ReadOnly Property FPS() As Long
      Get
         Return mlngFPS
      End Get
   End Property

   ''' <summary>Returns the average number of frames per second.</summary>
   ''' <remarks>Please make sure you use ResetAverageFPS method befor retrieving this value.</remarks>
   Public ReadOnly Property AverageFPS() As Long
      Get
         Try
            ' With no full second counted since the reset, the divisor is zero. The integer
            ' division throws, the catch swallows it, and the property returns 0.
            Return mlngAverageFPSTotal \ mlngAverageCount
         Catch ex As Exception
         End Try
      End Get
   End Property

   ''' <summary>Sets the internal timer for FPS.</summary>
   ''' <remarks>CALL ONLY ONCE, just before you go into the main loop.</remarks>
   Public Sub StartFPS()
      ' Restarts the one-second window so that time spent before the loop is not counted.
      mobjTimer.CaptureTime()
      mlngCount = 0
   End Sub

   ''' <summary>This will reset the values that are stored for average fps.</summary>
   Public Sub ResetAverageFPS()
      mlngAverageCount = 0
      mlngAverageFPSTotal = 0
   End Sub

   ''' <summary>Call once per loop.</summary>
   Public Sub NewFrame()
      mlngCount += 1
      ' Counts frames until more than one second has passed since the last capture. That count
      ' becomes FPS, so 61 frames over 1.01 s gives 61.
      If mobjTimer.GetCurrentTime > (mobjTimer.LastCapturedTime + GameTimer.MilliToTicks(1000)) Then
         '//IF: Update FPS values.....
         mlngFPS = mlngCount
         mlngAverageCount += 1
         ' The average is the sum of the per-second counts divided by the number of seconds.
         ' For example, 60 and 58 give 59.
         mlngAverageFPSTotal += mlngCount
         mlngCount = 0
         mobjTimer.CaptureTime()
      End If
   End Sub

   Public Sub New()
      MyBase.New()
      mobjTimer = New GameTimer
   End Sub

End Class
