' Wraps a System.Timers.Timer as a pausable countdown or count-up clock in which StartTime serves
' as both the total and the tick interval. Start clears the counters and arms the timer. Pause
' measures how far into the current interval it got, adds that to _elapsed and stores the rest.
' Resume runs that shortened interval, and the Elapsed handler adds each finished interval to
' _elapsed, restores the full interval and raises TimeElapsed. Pause and the handler both measure
' from _intervalStartTime, so every path that begins an interval resets it.
Imports System.ComponentModel
Imports System.Timers

Public Class clsCountdownTimer
    Implements IDisposable

    Private ReadOnly _timer As Timers.Timer
    Private _startTime As Double
    Private _elapsed As Double
    Private _isPaused As Boolean
    Private _remainingInInterval As Double
    Private _intervalStartTime As DateTime
    Private _isStopped As Boolean

    ' Event Declaration
    Public Event TimeElapsed(sender As Object, e As EventArgs)

    ' Public Properties
    Public Property StartTime As Double
        Get
            Return _startTime
        End Get
        Set(value As Double)
            _startTime = value
            ' Writing StartTime also sets the interval at once, and Timer.Interval throws on zero
            ' or negative values.
            _timer.Interval = value
        End Set
    End Property

    Public Property CountDirection As TimerDirection = TimerDirection.Decrement
    Public Property AutoReset As Boolean
        Get
            Return _timer.AutoReset
        End Get
        Set(value As Boolean)
            _timer.AutoReset = value
        End Set
    End Property
    Public Property SynchronizingObject As ISynchronizeInvoke
        Get
            Return _timer.SynchronizingObject
        End Get
        Set(value As ISynchronizeInvoke)
            _timer.SynchronizingObject = value
        End Set
    End Property

    Public ReadOnly Property RemainingTime As Double
        Get
            If CountDirection = TimerDirection.Decrement Then
                ' Decrement counts down from StartTime, clamped at 0. _elapsed moves only on ticks
                ' and pauses, so this value steps rather than running smoothly.
                Return Math.Max(0, _startTime - _elapsed)
            Else
                Return _elapsed
            End If
        End Get
    End Property
    Public ReadOnly Property IsRunning As Boolean
        Get
            Return _timer.Enabled
        End Get
    End Property
    Public ReadOnly Property IsPaused As Boolean
        Get
            Return _isPaused
        End Get
    End Property
    ' Constructor
    Public Sub New()
        _timer = New Timers.Timer With {
                .AutoReset = True
            }
        AddHandler _timer.Elapsed, AddressOf OnTimerElapsed
    End Sub

    ' Public Methods
    Public Sub Start()
        _elapsed = 0
        _isPaused = False
        _isStopped = False
        _remainingInInterval = 0
        _intervalStartTime = DateTime.Now
        _timer.Interval = _startTime
        _timer.Start()
    End Sub

    Public Sub [Stop]()
        ' The flag makes the handler ignore an Elapsed event already queued when Stop ran.
        ' Clearing the pause state means a later Resume does nothing.
        _isStopped = True
        _timer.Stop()
        _isPaused = False
        _remainingInInterval = 0
    End Sub

    Public Sub Pause()
        If _timer.Enabled AndAlso Not _isPaused Then
            _timer.Stop()
            _isPaused = True
            ' Track how far through current interval
            Dim elapsedInInterval = (DateTime.Now - _intervalStartTime).TotalMilliseconds
            ' Example: with an interval of 1000 paused 400 ms in, 600 is left to run and 400 is
            ' added to _elapsed. The floor of 1 keeps the interval positive if the pause lands at
            ' or past the end.
            _remainingInInterval = Math.Max(1, _timer.Interval - elapsedInInterval)
            _elapsed += elapsedInInterval
        End If
    End Sub

    Public Sub [Resume]()
        If _isPaused Then
            _isPaused = False
            _timer.Interval = _remainingInInterval
            _intervalStartTime = DateTime.Now
            _timer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Clears the counters only; the timer stays running or stopped as it was, and its interval is
    ''' unchanged.
    ''' </summary>
    Public Sub Reset()
        _elapsed = 0
        _isPaused = False
        _remainingInInterval = 0
    End Sub

    ' Handler for timer events
    Private Sub OnTimerElapsed(sender As Object, e As Timers.ElapsedEventArgs)
        If Not _isStopped Then
            ' After a resume this adds the shortened interval. In the 600 example, 400 + 600 gives
            ' a full 1000 before the interval returns to StartTime. A one-shot timer keeps it, as
            ' setting Interval would start it again; Start sets it anew.
            _elapsed += _timer.Interval
            If _timer.AutoReset AndAlso _timer.Interval <> _startTime Then
                _timer.Interval = _startTime
            End If
            _intervalStartTime = DateTime.Now  ' Reset for next interval
            RaiseEvent TimeElapsed(Me, EventArgs.Empty)
        End If
    End Sub

    ' IDisposable Implementation
    Public Sub Dispose() Implements IDisposable.Dispose
        _timer?.Dispose()
    End Sub
End Class
