Imports System.IO
Imports System.Windows.Media
Imports PC_VolumeControl

''' <summary>
''' Audio player control. A clip is staged before it plays, playlists advance through a one-shot
''' timer, and every user action is ignored while Locked.
''' </summary>
Public Class uc_Audio

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Staged clip that plays on the next matching PassMedia or on MovePreviewToProgram.
    ''' </summary>
    Dim _previewClip As String = String.Empty
    ''' <summary>
    ''' Clip currently playing. The schedule check compares against it to decide whether to stop.
    ''' </summary>
    Dim _programClip As String = String.Empty
    Dim _looping As Boolean = False
    Dim WithEvents _mediaPlayer As System.Windows.Media.MediaPlayer = Nothing
    Dim _fadeIn As Boolean = False
    Dim _locked As Boolean = False

    Dim _audioPath As String = String.Empty
    Dim WithEvents _positionTimer As New Timer With {.Interval = 500}
    Dim WithEvents _fadeOutTimer As New Timer With {.Interval = 25}
    Dim WithEvents _playlistTimer As New Timer()
    Dim _lastSystemVolume As Integer = -1
    Dim _lastMediaVolume As Double = -1.0
    Dim _mediaState As MediaState = MediaState.NotSet


    ' Playlist variables
    Dim _currentPlaylist As String = String.Empty
    ''' <summary>
    ''' Nothing means no playlist, and ProcessPlayList then leaves playlist mode.
    ''' </summary>
    Dim _playlistItems() As clsPlayFile2XML.PlayListItem
    Dim _currentPlaylistIndex As Integer = 0
    Dim _playlistLooping As Boolean = False
    Dim _runningInPlaylistMode As Boolean = False
    Dim _playlistCancelled As Boolean = False

    ' Media state management
    Public Enum MediaState
        NotSet = 0
        Stopped = 1
        Paused = 2
        Playing = 3
        Loaded = 4
    End Enum

    ''' <summary>
    ''' While set, PassMedia (except calls from the playlist engine), StopAudio, StopMedia,
    ''' PassPlayList, play/pause and skip are all ignored.
    ''' </summary>
    Property Locked As Boolean
        Set(value As Boolean)
            _locked = value
            If _locked Then
                picLock.BackgroundImage = My.Resources.lock
            Else
                picLock.BackgroundImage = My.Resources.lock_off_disabled
            End If
        End Set
        Get
            Return _locked
        End Get
    End Property

    Private Property AudioFile As String
        Get
            Return _audioPath
        End Get
        Set(value As String)
            _audioPath = value
        End Set
    End Property

    Public Sub PassMedia(ByVal audioPath As String, Optional ByVal looping As Boolean = False, Optional ByVal force2Program As Boolean = False, Optional ByVal calledByPlaylistEngine As Boolean = False, Optional ByVal fadeInOut As Boolean = False)

        ' The playlist engine bypasses the lock, so a running playlist keeps advancing while the
        ' user is locked out.
        If (calledByPlaylistEngine) OrElse (Not Locked) Then

            _fadeIn = fadeInOut

            If Not glob_FileExists(audioPath) Then
                LOG?.AddMSG(CStr(Now) & " -Audio PassMedia File=" & audioPath & " -FileMissing", False)
                ' A missing file is handled as if the clip had ended, so in playlist mode the
                ' timer moves on to the next item instead of stalling.
                MediaEnded()
                Exit Sub
            End If

            If Not calledByPlaylistEngine Then      'IF NOT CALLED BY LAUNCHTIMER THEN THE OPERATION CANCELS THE PLAYLIST!!!
                _playlistCancelled = True
                SetLabelText_ThreadSafe(lblNextClip, String.Empty)
            Else
                _playlistCancelled = False
            End If

            ' Staging the same path first makes the comparison below match, so the clip plays on
            ' this call instead of waiting for a second one.
            If force2Program = True Then
                _previewClip = audioPath
            End If

            ' A clip is staged on the first call and plays only when the same path is passed
            ' again; a different path replaces the staged clip. The staged name is shown in
            ' lblPrevDec.
            If String.IsNullOrEmpty(_previewClip) Then
                _previewClip = audioPath
                SetLabelText_ThreadSafe(lblPrevDec, Path.GetFileNameWithoutExtension(_previewClip))
            ElseIf (audioPath = _previewClip) Then
                _previewClip = String.Empty
                SetLabelText_ThreadSafe(lblPrevDec, String.Empty)

                _programClip = audioPath

                If glob_FileExists(_programClip) Then
                    SetLabelText_ThreadSafe(lblProgDec, Path.GetFileNameWithoutExtension(_programClip))
                    PlayClip(_programClip, looping)
                End If
            Else
                _previewClip = audioPath
                SetLabelText_ThreadSafe(lblPrevDec, Path.GetFileNameWithoutExtension(_previewClip))
            End If
        End If
    End Sub

    Public Sub MovePreviewToProgram()
        If glob_FileExists(_previewClip) Then
            _programClip = _previewClip
            _previewClip = String.Empty
            SetLabelText_ThreadSafe(lblPrevDec, String.Empty)
            SetLabelText_ThreadSafe(lblProgDec, Path.GetFileNameWithoutExtension(_programClip))
            PlayClip(_programClip)
        End If
    End Sub

    Public Sub SetFade(fadeOn As Boolean)
        _fadeIn = fadeOn
    End Sub

    Public Sub StopAudio()

        If Not Locked Then
            ' The fade finishes the stop through StopMedia. The playlist is cancelled and its
            ' timer disabled right away, so no next item starts during the fade.
            _fadeOutTimer.Start()

            SetLabelText_ThreadSafe(lblPosition, String.Empty)
            SetLabelText_ThreadSafe(lblNextClip, String.Empty)

            _playlistCancelled = True
            _currentPlaylist = String.Empty
            ControlTimer_ThreadSafe(_playlistTimer, False)
            SetButtonVisible_ThreadSafe(btnPL_Forward_OLD, False)
        End If
    End Sub

    Public Sub PassPlayList(ByVal playFilePath As String, ByVal loopPlaylist As Boolean)

        If Not Locked Then
            ' The same path as the loaded list resumes at the current index without re-reading the
            ' file. A new path resets the index and deserializes the file.
            If playFilePath = _currentPlaylist Then
                _playlistLooping = loopPlaylist
                _runningInPlaylistMode = True
                _playlistCancelled = False

                ProcessPlayList()
            Else
                _playlistItems = Nothing
                _currentPlaylistIndex = 0

                If Not glob_FileExists(playFilePath) Then
                    ShowErrorMessage("The Playlist you have selected does not exist." & vbNewLine &
                                  "We recommend you clear this button and save the button page again",
                                  "Missing File")
                Else
                    _currentPlaylist = playFilePath
                    _playlistLooping = loopPlaylist

                    Dim tempPlayList As New clsPlayFile2XML

                    If DeSerializeXmlData(playFilePath, tempPlayList) = False Then
                        LOG?.AddMSG("Error Reading Playlist ", True)
                    Else
                        ' If the file holds no items, _playlistItems stays Nothing and nothing
                        ' plays.
                        If tempPlayList IsNot Nothing AndAlso
                        tempPlayList.arPlayListItems IsNot Nothing Then
                            _playlistItems = tempPlayList.arPlayListItems

                            'Init the playlist varables so we can start playing
                            _runningInPlaylistMode = True
                            'Assume not cancelled
                            _playlistCancelled = False
                            _currentPlaylistIndex = 0

                            SetButtonVisible_ThreadSafe(btnPL_Forward_OLD, True)

                            ProcessPlayList()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PlayClip(ByVal audioPath As String, Optional ByVal loopClip As Boolean = True)

        If Not glob_FileExists(audioPath) Then
            If LOG IsNot Nothing Then
                LOG.AddMSG($"ucAudio.PlayClip: audio file missing {audioPath}", True)
            End If
            Exit Sub
        End If

        ' MediaEnded reads this flag. MovePreviewToProgram relies on the default True, so a clip
        ' moved from preview loops until it is stopped.
        _looping = loopClip

        Dim fileInfo As New FileInfo(audioPath)
        Dim ext As String = fileInfo.Extension.ToUpper

        ' Only MP3 and WAV are accepted, judged by extension. ToUpper makes the check
        ' case-insensitive.
        If ext <> ".MP3" AndAlso ext <> ".WAV" Then
            SetLabelText_ThreadSafe(lblProgDec, "INVALID FILE TYPE")
            _mediaState = MediaState.NotSet
            Exit Sub
        End If

        Dim uri As New Uri(audioPath)

        Try
            ' Initialize media player if needed
            If _mediaPlayer IsNot Nothing Then
                ControlTimer_ThreadSafe(_fadeOutTimer, False)
                _mediaPlayer.Stop()
                _mediaPlayer.Close()
                _mediaState = MediaState.Stopped
            Else
                _mediaPlayer = New MediaPlayer()
            End If

            ' Open the audio file through the media player
            _mediaPlayer.Open(uri)
            _mediaState = MediaState.Loaded

            ' The volume is reapplied from the slider on every play, which also undoes the
            ' near-zero volume a fade-out left behind.
            _mediaPlayer.Volume = UcVolumeSlider.MediaVolumeLevel
            _mediaPlayer.Play()
            _mediaState = MediaState.Playing

            _positionTimer.Start()

        Catch ex As Exception
            If LOG IsNot Nothing Then
                LOG.AddMSG($"uc_Audio->PlayClip Error: {ex.Message}", True)
            End If

            SetLabelText_ThreadSafe(lblProgDec, "CANNOT PLAY FILE")
            _mediaState = MediaState.NotSet

            ' Clean up if there was an error
            If _mediaPlayer IsNot Nothing Then
                _mediaPlayer.Close()
                ' Clearing the field makes the next PlayClip build a fresh player.
                _mediaPlayer = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessPlayList()

        'LAUNCHTIMER IS A LOOP THAT WILL CALL THIS SUB AND DEPENDING ON CONDITIONS WILL RAISE AN EVENT
        'OR VIA A TIMER LOOP BACK AROUND TO CALL THIS PROC AGAIN ....
        'CALLED BY TIMER AND BY PREVIOUS EVENT....

        If _playlistItems Is Nothing Then
            _runningInPlaylistMode = False
            _playlistCancelled = True

            SetLabelText_ThreadSafe(lblNextClip, String.Empty)
            SetButtonVisible_ThreadSafe(btnPL_Forward_OLD, False)
            Exit Sub
        End If

        'Otherwise we must have a playlist
        SetButtonVisible_ThreadSafe(btnPL_Forward_OLD, True)

        ' Past the last item, a looping list wraps to 0 and plays item 0 in this same call.
        ' Otherwise playlist mode ends, and answering Yes only rewinds the index. Nothing plays
        ' until PassPlayList is called again with the same path, which then resumes at index 0.
        If _currentPlaylistIndex > (_playlistItems.Length - 1) Then

            If _playlistLooping Then
                _currentPlaylistIndex = 0
            Else
                _runningInPlaylistMode = False
                _playlistCancelled = True

                'Ask the user if we want to start over.
                Dim response As DialogResult = ShowQuestion("Your AUDIO Playlist has reached the end." &
                                                        vbNewLine &
                                                        "Would you like to start over from the beginning?" &
                                                        vbNewLine &
                                                        "NOTE: You will need to click the button again after reset.", "Reset Playlist")
                If response = DialogResult.OK OrElse
                   response = DialogResult.Yes Then
                    _currentPlaylistIndex = 0
                    Exit Sub
                Else
                    'No
                    Exit Sub
                End If
            End If
        End If

        If _currentPlaylistIndex <= (_playlistItems.Length - 1) Then
            If _playlistItems(_currentPlaylistIndex).Scheduled Then

                Dim dtNow As DateTime = Now 'Get current date / time

                ' Both bounds are exclusive, so a time exactly equal to StartDateTime or
                ' EndDateTime counts as outside the window.
                If dtNow <= _playlistItems(_currentPlaylistIndex).StartDateTime OrElse dtNow >= _playlistItems(_currentPlaylistIndex).EndDateTime Then       'CURRENT DATE / TIME OUTSIDE OF PLAY WINDOW?

                    If _playlistItems(_currentPlaylistIndex).SrcPath = _programClip Then          'IF THIS IS A SCHEDULED FILE AND IT CAN NO LONGER BE PLAYED THEN...
                        StopMedia()                                                         'IF IT WAS PLAYING, STOP IT!
                        Exit Sub
                    Else        'NOT PLAYING, CONTINUE
                        ' Enabling the timer skips this item, because its Tick adds one to the
                        ' index before calling back here.
                        ControlTimer_ThreadSafe(_playlistTimer, True)    'OTHERWISE KEEP LOOPING AROUND
                        Exit Sub
                    End If
                End If

            End If

            'Otherwise play the clip
            Dim playMe As String = _playlistItems(_currentPlaylistIndex).SrcPath
            If Not String.IsNullOrEmpty(playMe) Then
                Dim delayMilliSeconds As Integer = CInt(_playlistItems(_currentPlaylistIndex).DelayInSeconds)
                If delayMilliSeconds < 1000 Then
                    delayMilliSeconds = delayMilliSeconds * 1000
                End If
                _playlistTimer.Interval = Math.Max(1, delayMilliSeconds)
                If Not _playlistCancelled Then
                    ' looping is False so that MediaEnded advances the list. force2Program makes
                    ' PassMedia play at once rather than stage.
                    PassMedia(playMe, False, True, True, True)
                    'THIS NEXT PROCEDURE WILL NOT BE CALLED IF PLAY WAS CANCELLED!
                    UpdateNextItemInfo()
                End If
            End If
        End If

    End Sub

    Private Sub UpdateNextItemInfo()

        ' Compute index for the next item.
        Dim nextIndex As Integer = _currentPlaylistIndex + 1
        Dim nextPath As String = String.Empty

        ' If there are enough items, get the next item.
        If _playlistItems.Length > nextIndex Then
            nextPath = _playlistItems(nextIndex).SrcPath
        Else
            ' Otherwise wrap around to the first item.
            If _playlistItems.Length > 0 AndAlso _playlistItems(0) IsNot Nothing Then
                nextPath = _playlistItems(0).SrcPath
            End If
        End If

        ' If the next path exists, display its filename.
        If glob_FileExists(nextPath) Then
            Dim nextFileInfo As New FileInfo(nextPath)
            SetLabelText_ThreadSafe(lblNextClip, nextFileInfo.Name)
        End If

    End Sub

    Private Sub StopMedia()
        ' Ignored while Locked, including calls from the fade timer and the schedule check.
        If Not Locked Then
            Try
                If _mediaPlayer IsNot Nothing Then
                    ' Only a Playing or Paused player is released. A Stopped or Loaded one is
                    ' closed but kept. The playlist is cancelled only when one is loaded.
                    If _mediaState = MediaState.Playing OrElse _mediaState = MediaState.Paused Then
                        _mediaPlayer.Stop()
                        _mediaPlayer.Close()
                        _mediaState = MediaState.Stopped

                        If Not String.IsNullOrEmpty(_currentPlaylist) Then
                            _playlistCancelled = True
                        End If

                        SetLabelText_ThreadSafe(lblProgDec, String.Empty)
                        SetLabelText_ThreadSafe(lblPosition, String.Empty)
                        SetLabelText_ThreadSafe(lblNextClip, String.Empty)

                        _mediaPlayer = Nothing
                    Else
                        ' If in Stopped or Loaded state, just ensure it's stopped
                        _mediaPlayer.Stop()
                        _mediaPlayer.Close()

                        SetLabelText_ThreadSafe(lblProgDec, String.Empty)
                        SetLabelText_ThreadSafe(lblPosition, String.Empty)
                        SetLabelText_ThreadSafe(lblNextClip, String.Empty)
                    End If
                End If
            Catch ex As Exception
                LOG?.AddMSG($"uc_Audio:StopMedia {ex.Message}", False)
                _mediaState = MediaState.NotSet
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both the Play and Pause buttons call this, so either one toggles. In the Loaded, Stopped or
    ''' NotSet states it does nothing.
    ''' </summary>
    Private Sub PlayPause()

        ' Calls to play/pause controls when the media player is nothing are ignored.
        If _mediaPlayer Is Nothing Then
            _mediaState = MediaState.NotSet
            Exit Sub
        End If

        Try
            If _mediaState = MediaState.Paused Then
                _mediaPlayer.Play()
                _mediaState = MediaState.Playing
                _positionTimer.Start()
            ElseIf _mediaState = MediaState.Playing Then
                _mediaPlayer.Pause()
                _mediaState = MediaState.Paused
            End If
        Catch ex As Exception
            'Log the error and block further retries
            If LOG IsNot Nothing Then
                LOG.AddMSG($"PlayPause error: {ex.Message}", True)
            End If
            _mediaState = MediaState.NotSet
        End Try
    End Sub

    ''' <summary>
    ''' Formats whole seconds as mm:ss, with a leading '-' when the minutes are negative. For
    ''' example, 125 gives "02:05" and -130 gives "-02:10". Minutes are not capped at 59, so 3725
    ''' gives "62:05".
    ''' </summary>
    Private Function SecondsToTimeFormat(ByVal totalSeconds As Integer) As String

        Dim negative As Boolean = False   ' tracks whether to put a '-' on the output
        Dim minutes As Integer = totalSeconds \ 60 ' retrieves the minutes, preserving the negative sign
        If (minutes < 0) Then
            negative = True
            minutes = Math.Abs(minutes)
        End If
        Dim seconds As Integer = Math.Abs(totalSeconds Mod 60)     ' retrieves the seconds
        If (seconds < 0) Then
            negative = True
            seconds = Math.Abs(seconds)
        End If
        Return If(negative = True, "-", "") & String.Format("{0:D2}:{1:D2}", minutes, seconds) ' applies a negative sign and formats time
    End Function

    'Abstracting away the repeated error message code to keep the code DRY
    Private Function ShowErrorMessage(ByVal message As String, ByVal title As String) As DialogResult
        Using msgBox As New diaMsgBox(message, title, True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            Return msgBox.ShowDialog(frmUI)
        End Using
    End Function

    Private Function ShowQuestion(ByVal message As String, ByVal title As String) As DialogResult
        Using msgBox As New diaMsgBox(message, title, True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            Return msgBox.ShowDialog(frmUI)
        End Using
    End Function

    'Thread safe way to set a label's text.
    'Source: https://stackoverflow.com/questions/20090571/cannot-access-a-disposed-object-error-but-i-dont-see-anything-being-disposed
    Private Sub SetLabelText_ThreadSafe(ByVal label As Label, ByVal text As String)
        If label Is Nothing Then Exit Sub

        ' Check whether we are on a different thread.
        If label.InvokeRequired Then
            ' Try to invoke again on the UI thread.
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {label, text})
            Catch ex As Exception
                ' Swallow exceptions arising from closing.
                LOG?.AddMSG($"SetLabelText_ThreadSafe error: {ex.Message}", False)
            End Try
        Else
            ' We are on the UI thread so set the value for the label.
            label.Text = text
        End If
    End Sub

    Private Delegate Sub SetLabelText_Delegate(ByVal label As Label, ByVal text As String)

    'Thread safe way to set a button visible value.
    'Source: https://stackoverflow.com/questions/20090571/cannot-access-a-disposed-object-error-but-i-dont-see-anything-being-disposed
    Private Sub SetButtonVisible_ThreadSafe(ByVal button As Button, ByVal state As Boolean)
        If button Is Nothing Then Exit Sub

        ' Check whether we are on a different thread.
        If button.InvokeRequired Then
            ' Try to invoke again on the UI thread.
            Dim d As New SetButtonVisible_Delegate(AddressOf SetButtonVisible_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {button, state})
            Catch ex As Exception
                ' Swallow exceptions arising from closing.
                LOG?.AddMSG($"SetButtonVisible_ThreadSafe error: {ex.Message}", False)
            End Try
        Else
            ' We are on the UI thread so set the value for the button.
            button.Visible = state
        End If
    End Sub

    Private Delegate Sub SetButtonVisible_Delegate(ByVal button As Button, ByVal state As Boolean)

    Private Sub ControlTimer_ThreadSafe(ByVal timer As Timer, ByVal state As Boolean)
        ' Enabling or disabling is marshaled to the UI thread so the timer is controlled from the
        ' thread that runs the Tick handlers.
        If Me.InvokeRequired = True Then
            ' Try to invoke again on the UI thread.
            Dim d As New ControlTimer_Delegate(AddressOf ControlTimer_ThreadSafe)
            Try
                Me.BeginInvoke(d, New Object() {timer, state})

            Catch ex As Exception       'Swallow exceptions arising from closing
                If LOG IsNot Nothing Then
                    LOG.AddMSG($"ControlTimer_ThreadSafe error: {ex.Message}", False)
                End If
            End Try
        Else
            timer.Enabled = state
        End If
    End Sub
    Private Delegate Sub ControlTimer_Delegate(ByVal timer As Timer, ByVal state As Boolean)

    ''' <summary>
    ''' The timer is one-shot and disabled on entry, so each enable advances the playlist by exactly
    ''' one item.
    ''' </summary>
    Private Sub _playlistTimer_Tick(sender As Object, e As EventArgs) Handles _playlistTimer.Tick

        _playlistTimer.Enabled = False

        If _playlistCancelled Then Exit Sub
        If _runningInPlaylistMode Then
            _currentPlaylistIndex += 1
            ProcessPlayList()
        End If

    End Sub

    ' Updates the media position once media has been loaded.
    Private Sub _positionTimer_Tick(sender As Object, e As EventArgs) Handles _positionTimer.Tick
        ' The timer stops itself on entry and restarts only while a clip is Playing or Paused.
        ' Ticks never pile up, and the timer halts on its own once playback ends.
        _positionTimer.Stop()

        Try
            If _mediaPlayer IsNot Nothing AndAlso
               (_mediaState = MediaState.Playing OrElse
                _mediaState = MediaState.Paused) Then
                Dim currentPosition As Double = _mediaPlayer.Position.TotalSeconds
                ' Until the duration is known the label keeps its old text, but the timer still
                ' restarts.
                If _mediaPlayer.NaturalDuration.HasTimeSpan Then
                    Dim fileLength As Double = _mediaPlayer.NaturalDuration.TimeSpan.TotalSeconds()
                    If fileLength > currentPosition Then
                        ' This shows remaining time, not elapsed time. CInt rounds to nearest, so
                        ' 124.6 s left becomes 125 and shows "02:05".
                        SetLabelText_ThreadSafe(lblPosition, SecondsToTimeFormat(CInt((fileLength - currentPosition))))
                    Else
                        SetLabelText_ThreadSafe(lblPosition, String.Empty)
                    End If
                End If
                _positionTimer.Start()
            Else
                'Timer doesn't have useable data, show blank string in the proper position
                _mediaState = MediaState.Stopped
                SetLabelText_ThreadSafe(lblPosition, String.Empty)
            End If
        Catch ex As Exception
            If LOG IsNot Nothing Then
                LOG.AddMSG($"Position timer error: {ex.Message}", True)
            End If

            'Error must have occurred, put the universal not-set symbol in the position
            SetLabelText_ThreadSafe(lblPosition, "<->")
            _mediaState = MediaState.Stopped
        End Try
    End Sub

    ''' <summary>
    ''' Each 25 ms tick lowers the volume by 0.05. From 0.985 it takes 19 steps to reach 0.035, and
    ''' the 20th tick stops playback, about 500 ms in all. The lowered volume is not restored here.
    ''' </summary>
    Private Sub _fadeOutTimer_Tick(sender As Object, e As EventArgs) Handles _fadeOutTimer.Tick
        'Adjust the volume by a small amount until the volume is zero then stop play
        Try
            If _mediaPlayer IsNot Nothing Then
                ' Get the current volume.
                Dim volume As Double = _mediaPlayer.Volume

                If volume >= 0.05 Then
                    'Adjust the volume by a small amount until the volume is zero then stop play
                    volume -= 0.05

                    'Save the new value
                    _mediaPlayer.Volume = volume
                Else
                    'Volume must be zero, end the fade timer and stop 
                    _fadeOutTimer.Stop()
                    'Now stop playing
                    StopMedia()
                End If
            Else
                _fadeOutTimer.Stop()
                _mediaState = MediaState.NotSet
            End If

        Catch ex As Exception
            If LOG IsNot Nothing Then
                LOG.AddMSG($"Fade out timer error: {ex.Message}", True)
            End If
            'Let's as a matter of safety stop the timer and the media
            _fadeOutTimer.Stop()
            StopMedia()
        End Try

    End Sub

    Private Sub _mediaPlayer_MediaEnded(sender As Object, e As EventArgs) Handles _mediaPlayer.MediaEnded
        'This member is raised by alternate thread context so we need to make sure we invoke on the main UI after exiting
        MediaEnded()
    End Sub

    Private Sub MediaEnded()
        Try
            ' Looping works by rewinding to zero each time the clip ends.
            If _looping Then
                _mediaPlayer.Position = TimeSpan.Zero
                _mediaPlayer.Play()
                _mediaState = MediaState.Playing
            Else
                ' In playlist mode the next item is started by the playlist timer, not directly
                ' here.
                If Not _playlistCancelled AndAlso _runningInPlaylistMode Then
                    ControlTimer_ThreadSafe(_playlistTimer, True)
                Else
                    ' Not part of a playlist, simply set media back to start
                    _programClip = String.Empty
                    SetLabelText_ThreadSafe(lblProgDec, String.Empty)
                    _positionTimer.Enabled = False
                    SetLabelText_ThreadSafe(lblPosition, String.Empty)
                    _mediaState = MediaState.Stopped
                End If
            End If
        Catch ex As Exception
            If LOG IsNot Nothing Then
                LOG.AddMSG($"MediaEnded error: {ex.Message}", True)
            End If

            _mediaState = MediaState.NotSet
        End Try
    End Sub

    Private Sub _mediaPlayer_MediaFailed(sender As Object, e As ExceptionEventArgs) Handles _mediaPlayer.MediaFailed
        If LOG IsNot Nothing Then
            LOG.AddMSG($"ucAudio->MediaFailed: {e.ErrorException.Message}", True)
        End If

        'We can't play the file but can we continue if part of a playlist?
        'In media error, easier solution is to call the media ended event if loop not set since media
        'did not complete playing
        _mediaState = MediaState.NotSet
        ' A failed playlist item is skipped like an ended one. Outside a playlist the fade-out
        ' stop runs instead.
        If Not _playlistCancelled AndAlso _runningInPlaylistMode Then
            ControlTimer_ThreadSafe(_playlistTimer, True)
        Else
            'Not in playlist mode so media is just stopped due to error
            StopAudio()
            _programClip = String.Empty
            SetLabelText_ThreadSafe(lblProgDec, String.Empty)
            _positionTimer.Enabled = False
            SetLabelText_ThreadSafe(lblPosition, String.Empty)
            _mediaState = MediaState.Stopped
        End If
    End Sub

    Private Sub _mediaPlayer_MediaOpened(sender As Object, e As EventArgs) Handles _mediaPlayer.MediaOpened
        _positionTimer.Enabled = True
    End Sub

    Private Sub UcVolumeSlider_VolumeChange(ByVal systemVolume As Integer, ByVal mediaLevel As Double) Handles UcVolumeSlider.VolumeChange
        ' Unchanged values are skipped. The media level is recorded only when a player exists;
        ' otherwise the next PlayClip takes it from the slider.
        If systemVolume <> _lastSystemVolume OrElse mediaLevel <> _lastMediaVolume Then
            Try
                'Set the system audio level
                VolumeControl.SetVolume(systemVolume)
                _lastSystemVolume = systemVolume
                If _mediaPlayer IsNot Nothing Then
                    _mediaPlayer.Volume = mediaLevel
                    _lastMediaVolume = mediaLevel
                End If
            Catch ex As Exception
                If LOG IsNot Nothing Then
                    LOG.AddMSG($"VolumeChange error: {ex.Message}", True)
                End If
            End Try
        End If
    End Sub

    Private Sub uc_Audio_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Stop and clean up media player resources
        If _mediaPlayer IsNot Nothing Then
            _mediaPlayer.Close()
            _mediaPlayer = Nothing
            _mediaState = MediaState.NotSet
        End If

        ' Dispose of timers
        _positionTimer?.Dispose()
        _fadeOutTimer?.Dispose()
        _playlistTimer?.Dispose()
    End Sub

    Private Sub uc_Audio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' If the system volume can't be set, the slider is hidden and disabled, and the
            ' control plays without it.
            VolumeControl.SetVolume(UcVolumeSlider.SystemVolumeLevel)
        Catch
            If LOG IsNot Nothing Then
                LOG.AddMSG($"ucAudio->Load->SetVolume Failed, Hide Slider Control", True)
            End If
            UcVolumeSlider.Visible = False
            UcVolumeSlider.Enabled = False
        End Try
    End Sub

    '- Method ensures smooth corners for output label
    '- Methods assists with glass effect on channel output labels
    Private Sub lblAudioOutput_Paint(sender As Object, e As PaintEventArgs) Handles lblAudioOutput.Paint

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Using fillBrush = New SolidBrush(_ChannelColor_Audio)
            Try
                e.Graphics.FillRectangle(fillBrush, New Rectangle(0, 0, lblAudioOutput.Width, lblAudioOutput.Height))

                Using textFormat = StringFormat.GenericTypographic
                    textFormat.Alignment = StringAlignment.Center
                    ' With centre alignment, x = Width / 2 centres the text horizontally.
                    e.Graphics.DrawString("Audio Output", glob_Font_16, Drawing.Brushes.LightGray, lblAudioOutput.Width / 2, 0, textFormat)
                End Using

            Catch ex As Exception
                If LOG IsNot Nothing Then
                    LOG.AddMSG($"lblAudioOutput_Paint error: {ex.Message}", False)
                End If
            End Try
        End Using
    End Sub

    Private Sub picLock_Click(sender As Object, e As EventArgs) Handles picLock.Click
        Locked = Not Locked
    End Sub

    Private Sub cLblMBtn_Play_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_Play.MouseUp
        If Me.Locked = False Then Me.PlayPause()
    End Sub

    Private Sub cLblMBtn_Pause_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_Pause.MouseUp
        If Me.Locked = False Then Me.PlayPause()
    End Sub

    Private Sub cLblMBtn_Stop_MouseUp(sender As Object, e As MouseEventArgs) Handles cLblMBtn_Stop.MouseUp
        Me.StopAudio()
    End Sub

    Private Sub btnPL_Forward_Click(sender As Object, e As EventArgs) Handles btnPL_Forward.Click
        If Locked = False Then
            ' Stopping the pending timer keeps it from advancing a second time after this manual
            ' skip.
            _playlistTimer.Stop()
            _currentPlaylistIndex += 1
            ProcessPlayList()
        End If
    End Sub

    Private Sub tmrPosition_Tick(sender As Object, e As EventArgs) Handles tmrPosition.Tick

    End Sub

    Private Sub tmrPlaylist_Tick(sender As Object, e As EventArgs) Handles tmrPlaylist.Tick

    End Sub
End Class
