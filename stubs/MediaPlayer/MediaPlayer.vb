' Plain stand-in for WPF's System.Windows.Media.MediaPlayer, which Mono lacks (no PresentationCore):
' without it uc_Audio, and so the main window, cannot even be created. Audio output is a device,
' so this plays nothing: it keeps the opened file, the volume and a running position, raises
' MediaOpened for a file that exists and MediaFailed for one that does not. The length of the
' media is not known (NaturalDuration has no TimeSpan), so MediaEnded is never raised.
Namespace System.Windows.Media
    Public Class MediaPlayer
        Private myClock As New Global.System.Diagnostics.Stopwatch
        Private myStart As Global.System.TimeSpan = Global.System.TimeSpan.Zero

        Public Event MediaOpened As Global.System.EventHandler
        Public Event MediaEnded As Global.System.EventHandler
        Public Event MediaFailed As Global.System.EventHandler(Of ExceptionEventArgs)

        Public Property Source As Global.System.Uri
        Public Property Volume As Double = 0.5

        Public ReadOnly Property NaturalDuration As Global.System.Windows.Duration
            Get
                Return Global.System.Windows.Duration.Automatic
            End Get
        End Property

        Public Property Position As Global.System.TimeSpan
            Get
                Return myStart + myClock.Elapsed
            End Get
            Set(value As Global.System.TimeSpan)
                myStart = value
                If myClock.IsRunning Then myClock.Restart() Else myClock.Reset()
            End Set
        End Property

        Public Sub Open(source As Global.System.Uri)
            Me.Source = source
            Position = Global.System.TimeSpan.Zero
            If Global.System.IO.File.Exists(source.LocalPath) Then
                RaiseEvent MediaOpened(Me, Global.System.EventArgs.Empty)
            Else
                RaiseEvent MediaFailed(Me, New ExceptionEventArgs(New Global.System.IO.FileNotFoundException("Media file not found", source.LocalPath)))
            End If
        End Sub

        Public Sub Play()
            If Source IsNot Nothing Then myClock.Start()
        End Sub

        Public Sub Pause()
            myClock.Stop()
        End Sub

        Public Sub [Stop]()
            myClock.Reset()
            myStart = Global.System.TimeSpan.Zero
        End Sub

        Public Sub Close()
            [Stop]()
            Source = Nothing
        End Sub
    End Class

    Public Class ExceptionEventArgs
        Inherits Global.System.EventArgs
        Public ReadOnly Property ErrorException As Global.System.Exception
        Public Sub New(errorException As Global.System.Exception)
            Me.ErrorException = errorException
        End Sub
    End Class
End Namespace

Namespace System.Windows
    Public Structure Duration
        Private myTimeSpan As Global.System.Nullable(Of Global.System.TimeSpan)

        Public Sub New(timeSpan As Global.System.TimeSpan)
            myTimeSpan = timeSpan
        End Sub

        Public Shared ReadOnly Property Automatic As Duration
            Get
                Return New Duration()
            End Get
        End Property

        Public ReadOnly Property HasTimeSpan As Boolean
            Get
                Return myTimeSpan.HasValue
            End Get
        End Property

        Public ReadOnly Property TimeSpan As Global.System.TimeSpan
            Get
                Return myTimeSpan.Value
            End Get
        End Property
    End Structure
End Namespace
