' Timer measures wall-clock time between Start and Stop by recording DateTime.Now ticks. It turns
' their difference into milliseconds and seconds, and uses zero as the "not set" marker for
' Started, Ended and Reset.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Model

  Public Class Timer
    Private _StartTimer As Int64
    Public ReadOnly Property MilliSeconds As Integer
      Get
        ' One tick is 100 ns, so dividing by 10000 gives milliseconds. A difference of 25,000
        ' ticks is 2.5, which Math.Round's default to-even rounding turns into 2. If Stop was
        ' never called, EndTimer is 0 and the result is negative.
        Return CInt(Math.Round((_EndTimer - _StartTimer) / 10000, 0))
      End Get
    End Property

    Public ReadOnly Property Seconds As Double
      Get
        ' Because MilliSeconds is already rounded, this has whole-millisecond precision, so 2 ms
        ' gives 0.002.
        Return MilliSeconds / 1000
      End Get
    End Property
    Private Property StartTimer As Int64
      Get
        Return _StartTimer
      End Get
      Set(value As Int64)
        _StartTimer = value
      End Set
    End Property
    Private _EndTimer As Int64
    Private Property EndTimer As Int64
      Get
        Return _EndTimer
      End Get
      Set(value As Int64)
        _EndTimer = value
      End Set
    End Property

    Public Sub Start()
      StartTimer = Now.Ticks
    End Sub

    Public Sub [Stop]()
      EndTimer = Now.Ticks
    End Sub

    Public Function Started() As Boolean
      ' Relies on Now.Ticks always being positive, so only Reset or a new instance can make this
      ' False.
      Return StartTimer > 0
    End Function

    Public Function Ended() As Boolean
      Return EndTimer > 0
    End Function

    Public Sub Reset()
      StartTimer = 0
      EndTimer = 0
    End Sub
  End Class
End Namespace
