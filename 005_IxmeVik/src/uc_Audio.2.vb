' Runs one audio output channel with a two-stage preview/program flow, a fade-out stop, an
' on-screen countdown and a timed playlist engine. PassMedia, MovePreviewToProgram, StopAudio and
' PassPlayList are the entry points, and each clip ends up in PlayClip, which drives a single
' reused WPF MediaPlayer. Three timers share the state fields: the position timer refreshes the
' remaining time, the fade timer lowers volume and then calls StopMedia, and the playlist timer
' advances the index and re-enters ProcessPlayList. When a clip ends, MediaEnded either restarts
' it, starts the playlist timer, or clears the program. The Locked flag blocks user-driven
' changes, and every label, button and timer change goes through the thread-safe helpers.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports PC_VolumeControl

Public Class uc_Audio
#Region " ENUMerations "

    ''' <summary>
    ''' Tracks what the media player is doing. Stop, pause and the position countdown only act on
    ''' Playing or Paused, and PlayClip passes through Loaded before reaching Playing.
    ''' </summary>
    Public Enum MediaState
        NotSet = 0
        Stopped = 1
        Paused = 2
        Playing = 3
        Loaded = 4
    End Enum

#End Region

#Region " DELEGATES "

    ''' <summary>
    ''' Used by the thread-safe helpers to marshal the call back onto the control's UI thread when
    ''' the caller is on another thread.
    ''' </summary>
    Private Delegate Sub SetButtonVisible_Delegate(ByVal button As Button, ByVal state As Boolean)
    Private Delegate Sub SetLabelText_Delegate(ByVal label As Label, ByVal text As String)
    Private Delegate Sub ControlTimer_Delegate(ByVal timer As Timer, ByVal state As Boolean)

#End Region

#Region " CLASS Variables "

    ''' <summary>
    ''' The preview clip is staged here. A second PassMedia call with the same path moves it to
    ''' _programClip and starts playback; an empty value means nothing is staged.
    ''' </summary>
    Private _previewClip As String = String.Empty
    Private _programClip As String = String.Empty
    ''' <summary>
    ''' Set by PlayClip. When true, MediaEnded rewinds to zero and plays again instead of advancing
    ''' the playlist or clearing the program.
    ''' </summary>
    Private _looping As Boolean = False
    Private WithEvents _mediaPlayer As System.Windows.Media.MediaPlayer = Nothing
    ''' <summary>
    ''' Stored by PassMedia and SetFade. The fade-out itself is driven by _fadeOutTimer, which does
    ''' not read this flag.
    ''' </summary>
    Private _fadeIn As Boolean = False
    Private _locked As Boolean = False
    Private _audioPath As String = String.Empty
    ''' <summary>
    ''' Fires twice a second to refresh the remaining-time label. Each tick stops it and restarts it
    ''' only while a clip is playing or paused.
    ''' </summary>
    Private WithEvents _positionTimer As New Timer With {.Interval = 500}
    ''' <summary>
    ''' Every 25 ms tick lowers player volume by 0.05, so from full volume the fade lasts about 20
    ''' ticks (roughly half a second) before StopMedia is called.
    ''' </summary>
    Private WithEvents _fadeOutTimer As New Timer With {.Interval = 25}
    ''' <summary>
    ''' Its interval is set from the current playlist item's delay. It is started when a clip ends,
    ''' fails or is skipped, and each tick moves the playlist one item forward.
    ''' </summary>
    Private WithEvents _playlistTimer As New Timer

    ''' <summary>
    ''' Starts at -1 so the first slider VolumeChange event always differs from the stored value and
    ''' is applied.
    ''' </summary>
    Private _lastSystemVolume As Integer = -1       ' Device is range 0000 - 65535
    Private _lastMediaVolume As Double = -1.0       ' WPF is 0f - 1f;   1f = 100%

    Private _mediaState As MediaState = uc_Audio.MediaState.NotSet

    Private _currentPlaylist As String = String.Empty
    ''' <summary>
    ''' Items read from the .playFile by PassPlayList. When Nothing, ProcessPlayList leaves playlist
    ''' mode and hides the forward button.
    ''' </summary>
    Private _playlistItems() As clsPlayFile2XML.PlayListItem

    ''' <summary>
    ''' Index of the playlist item now playing. It can briefly exceed the last index after a tick or
    ''' forward click; ProcessPlayList then wraps it to 0 or ends the list.
    ''' </summary>
    Private _currentPlaylistIndex As Integer = 0
    Private _playlistLooping As Boolean = False

    ' flag helper for knowing if loading from .playFile
    Private _runningInPlaylistMode As Boolean = False
    ''' <summary>
    ''' True means the playlist must not advance. It is set when the user passes media directly,
    ''' presses stop, or the list ends, and cleared when a playlist starts or the playlist engine
    ''' passes its own item.
    ''' </summary>
    Private _playlistCancelled As Boolean = False

#End Region

#Region " AUDIO MODE PROPERTIES "

    '--  METHOD to Toggle LOCK
    Public Property Locked() As Boolean
        Get
            Return _locked
        End Get
        Set(ByVal value As Boolean)
            ' Besides storing the flag, this swaps the lock icon so the operator sees whether show
            ' changes are being ignored.
            _locked = value
            If _locked Then
                Me.picLock.BackgroundImage = My.Resources.lock
            Else
                Me.picLock.BackgroundImage = My.Resources.lock_off_disabled
            End If
        End Set
    End Property

    '--  PROPERTY for path of AUDIO FILE
    Private Property AudioFile() As String
        Get
            Return _audioPath
        End Get
        Set(ByVal value As String)
            _audioPath = value
        End Set
    End Property

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '-- CALLED from CHANNEL UI when REQUEST for TRANSFER to PROGRAM
    '------------------------------------------------------------------------------------------------
    Public Sub PassMedia(ByVal audioPath As String, Optional ByVal looping As Boolean = False, Optional ByVal force2Program As Boolean = False, Optional ByVal calledByPlaylistEngine As Boolean = False, Optional ByVal fadeInOut As Boolean = False)

        '--  If Called by Playlist Engine, don't allow Show Locking to impede the regular playback of media.
        If Not calledByPlaylistEngine Then
            '--  Show LOCKING.
            If Me.Locked = True Then Exit Sub
        End If

        '--  SET variables
        _fadeIn = fadeInOut

        ' A missing file is logged and then handled as if the clip had ended, so a running
        ' playlist schedules its next item instead of stalling. Outside playlist mode, MediaEnded
        ' only clears the program display.
        If Not System.IO.File.Exists(audioPath) Then
            Call LOG.AddMSG(Now & " -Audio PassMedia File=" & audioPath & " -FileMissing", False)
            '-- if the File is missing, then force the PlaylistEngine to the next file
            Call MediaEnded()
            Exit Sub
        End If

        '-- Cancel any current player events
        If Not calledByPlaylistEngine Then
            ' Any manual pass stops the playlist from advancing. The playlist engine's own calls
            ' reset the flag so its sequence keeps going.
            _playlistCancelled = True                                                   ' NOTE:  Used to communicate to Playlist Engine, that the Disposal is due to "CANCELLATION"
            Call SetLabelText_ThreadSafe(Me.lblNextClip, String.Empty)
        Else
            _playlistCancelled = False
        End If


        '-- CHECK to see if PREVIEW is being forced directly to PROGRAM
        If force2Program Then _previewClip = audioPath


        '-- NOTE:  NOTHING IN THE PREVIEW USE CASE
        If String.IsNullOrEmpty(_previewClip) Then
            ' With nothing staged, the first press only loads the preview label and returns.
            ' Playback needs a second press on the same file, or force2Program.
            _previewClip = audioPath
            Call SetLabelText_ThreadSafe(Me.lblPrevDec, System.IO.Path.GetFileNameWithoutExtension(_previewClip))
            Exit Sub
        End If

        '--   BASIC PROGRAM Trigger 
        '-- NOTE:  SAME button;  so move PREVIEW --> PROGRAM  then start
        If audioPath = _previewClip Then        '--  Same file selected in chanPreview; Move File from Preview to Program
            '-- clear PREVIEW
            _previewClip = String.Empty
            Call SetLabelText_ThreadSafe(Me.lblPrevDec, String.Empty)
            '-- Pass Preview Audio to PROGRAM Methods 
            _programClip = audioPath
            If IO.File.Exists(_programClip) Then
                '-- START playing
                Call SetLabelText_ThreadSafe(Me.lblProgDec, System.IO.Path.GetFileNameWithoutExtension(_programClip))
                ' Plays with the caller's looping flag. The playlist engine passes False so that
                ' MediaEnded can advance to the next item.
                Call PlayClip(_programClip, looping)
            End If

        Else
            '-- NEW FILE in Preview;  Store in PREVIEW and WAIT
            _previewClip = audioPath
            Call SetLabelText_ThreadSafe(Me.lblPrevDec, System.IO.Path.GetFileNameWithoutExtension(_previewClip))

        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Public Sub MovePreviewToProgram()
        ' Promotes whatever is staged in preview, only if that file still exists, and always plays
        ' it looped. An empty or missing preview does nothing.
        If IO.File.Exists(_previewClip) Then
            '-- MOVE PREVIEW to PROGRAM CLIP VAR
            _programClip = _previewClip

            '-- CLEAR PREVIEW Vars and LABEL
            _previewClip = String.Empty
            Call SetLabelText_ThreadSafe(Me.lblPrevDec, String.Empty)

            Call SetLabelText_ThreadSafe(Me.lblProgDec, System.IO.Path.GetFileNameWithoutExtension(_programClip))

            Call PlayClip(_programClip, True)
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Public Sub SetFade(ByVal fadeOn As Boolean)
        ' Only records the flag; nothing else is started here.
        _fadeIn = fadeOn
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Public Sub StopAudio()
        '--  Show LOCKING.   No update to Show if Locked
        If Me.Locked = True Then Exit Sub


        '-- CAll FADE Out -> Stopmedia, -> etc.
        _fadeOutTimer.Start()

        '-- Unwire POSITION Time Remaining 
        Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)


        '-- UnWire the Time UNTIL NEXT clip starts
        Call SetLabelText_ThreadSafe(Me.lblNextClip, String.Empty)

        ' Stop Playlist if STOP button is selected
        _playlistCancelled = True
        ' Clearing the stored playlist path means the next PassPlayList call, even with the same
        ' file, reloads it and restarts from item 0.
        _currentPlaylist = String.Empty
        Call ControlTimer_ThreadSafe(_playlistTimer, False)


        '-- UnWire FORWARD Button
        Call SetButtonVisible_ThreadSafe(Me.btnPL_Forward, False)

    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Public Sub PassPlayList(ByVal playFilePath As String, ByVal loopPlaylist As Boolean)
        '--  Show LOCKING.   No update to Show if Locked
        If Me.Locked = True Then Exit Sub


        ' Passing the same .playFile again resumes from the current index without rereading the
        ' file. This is how a list reset at its end is restarted, and how a cancelled list is
        ' continued.
        If playFilePath = _currentPlaylist Then
            _playlistLooping = loopPlaylist

            '-- start or unpause playlist
            _runningInPlaylistMode = True
            _playlistCancelled = False
            Call ProcessPlayList()
        Else                                            '--  playfile selected;   DIFFERENT THAN FIRST
            ' A different file drops the old items and index first, so a missing or unreadable
            ' file leaves no stale list behind.
            _playlistItems = Nothing
            _currentPlaylistIndex = 0

            '--  Messagebox and DISPLAY contents of PLAYFILE 
            If Not System.IO.File.Exists(playFilePath) Then
                Call Me.ShowErrorMessage("The Playlist you have selected does not exist." & vbCrLf & _
                                                           "We recommend you clear this button and save the button page again", _
                                                           "Missing File")
                Exit Sub
            Else
                _currentPlaylist = playFilePath
                _playlistLooping = loopPlaylist

                Dim newPlayList As New clsPlayFile2XML
                ' DeSerializeXmlData fills newPlayList from the XML file. A False return is logged
                ' and the channel keeps its previous audio.
                If Not modGlobals.DeSerializeXmlData(playFilePath, newPlayList) Then
                    Call LOG.AddMSG("Error Reading Playlist ", True)
                    Exit Sub
                End If

                If newPlayList IsNot Nothing Then
                    ' A file with no items array leaves _playlistItems as Nothing and starts
                    ' nothing. _currentPlaylist is already set, though, so passing the same file
                    ' again calls ProcessPlayList, which then exits playlist mode.
                    If newPlayList.arPlayListItems IsNot Nothing Then
                        _playlistItems = newPlayList.arPlayListItems

                        '-- start or unpause playlist
                        _runningInPlaylistMode = True
                        _playlistCancelled = False

                        _currentPlaylistIndex = 0

                        Call SetButtonVisible_ThreadSafe(Me.btnPL_Forward, True)

                        Call ProcessPlayList()
                    End If
                End If    '--  newPlayList Not Nothing
            End If
        End If
    End Sub

#End Region


#Region " CLASS METHODS "

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub PlayClip(ByVal audioPath As String, Optional ByVal loopClip As Boolean = True)
        ' Only .MP3 and .WAV extensions are accepted. The check is case-insensitive through
        ' ToUpper, so "clip.wav" passes, while "clip.ogg" shows INVALID FILE TYPE and leaves the
        ' state NotSet.
        If Not System.IO.File.Exists(audioPath) Then Exit Sub

        _looping = loopClip

        Dim fi As New IO.FileInfo(audioPath)
        Dim ext As String = fi.Extension.ToUpper
        If ext <> ".MP3" AndAlso ext <> ".WAV" Then
            Call SetLabelText_ThreadSafe(Me.lblProgDec, "INVALID FILE TYPE")
            _mediaState = uc_Audio.MediaState.NotSet
            Return
        End If

        '--  LOAD the SELECTED FILE as next AUDIO To be played
        Dim uri As New Uri(audioPath)


        '-- Attempt to use media player
        Try
            ' The player instance is reused. The fade timer is halted first so a fade still
            ' running from an earlier stop cannot silence and stop the clip that is about to
            ' start.
            If _mediaPlayer IsNot Nothing Then
                Call ControlTimer_ThreadSafe(_fadeOutTimer, False)
                _mediaPlayer.Stop()
                _mediaPlayer.Close()
                _mediaState = uc_Audio.MediaState.Stopped
            Else
                _mediaPlayer = New System.Windows.Media.MediaPlayer   '-- create new instance
            End If

            ' Open is followed at once by Volume and Play. Media length is not known yet; the
            ' MediaOpened handler re-enables the position timer once it is.
            _mediaPlayer.Open(uri)
            _mediaState = uc_Audio.MediaState.Loaded

            '-- START PLAY
            _mediaPlayer.Volume = UcVolumeSlider.MediaVolumeLevel     ' set to slider level
            _mediaPlayer.Play()
            _mediaState = uc_Audio.MediaState.Playing

            '-- ACTIVATE Timers
            _positionTimer.Start()                              ' for position update

        Catch ex As Exception
            LOG.AddMSG("uc_Audio->PlayClip Error: " & ex.Message, True)
            SetLabelText_ThreadSafe(Me.lblProgDec, "CANNOT PLAY FILE")
            _mediaState = uc_Audio.MediaState.NotSet
            ' After a failure the player reference is dropped, so the next PlayClip builds a fresh
            ' MediaPlayer instead of reusing one in an unknown state.
            If _mediaPlayer IsNot Nothing Then
                _mediaPlayer.Close()
                _mediaPlayer = Nothing
            End If
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub ProcessPlayList()
        '-- CHANNEL has LOADED the .playFile
        If _playlistItems Is Nothing Then
            ' Without items the engine marks itself cancelled, so later clip endings and timer
            ' ticks will not try to advance.
            _runningInPlaylistMode = False
            _playlistCancelled = True

            ' No Playlist! Unwire the next label and forward button
            Call SetLabelText_ThreadSafe(Me.lblNextClip, String.Empty)
            Call SetButtonVisible_ThreadSafe(Me.btnPL_Forward, False)

            Exit Sub
        End If

        ' Show FORWARD btn
        Call SetButtonVisible_ThreadSafe(Me.btnPL_Forward, True)


        '-- CHANNEL has FINISHED PlayList
        If _currentPlaylistIndex > _playlistItems.Length - 1 Then
            '--  If Looping, then RESET & CONTINUE
            If _playlistLooping Then
                _currentPlaylistIndex = 0
            Else
                _runningInPlaylistMode = False
                _playlistCancelled = True

                Select Case ShowQuestion("Your AUDIO Playlist has reached the end." & vbCrLf & _
                                              "Would you like to start over from the beginning?" & vbCrLf & _
                                              "NOTE: You will need to click the button again after reset.", _
                                               "Reset Playlist")
                    Case DialogResult.OK, DialogResult.Yes
                        '-- RESET Playlist
                        _currentPlaylistIndex = 0
                End Select
                Exit Sub
            End If
        End If

        '-- END Conditions;   START Next Clip;    Commence Playlist
        If _currentPlaylistIndex <= _playlistItems.Length - 1 Then
            ' Scheduled items play only strictly between StartDateTime and EndDateTime. Both
            ' boundary instants count as outside the window.
            Dim playItem = _playlistItems(_currentPlaylistIndex)

            ' Only play if scheduled date/time is within range
            If playItem.Scheduled Then
                Dim nowTime = Now
                If nowTime <= playItem.StartDateTime OrElse nowTime >= playItem.EndDateTime Then
                    ' Skip this playlist item!

                    ' If current item has different filepath than program, then go to next file in playlist
                    If playItem.SrcPath = _programClip Then
                        Call StopMedia()
                        Exit Sub
                    Else
                        Call ControlTimer_ThreadSafe(_playlistTimer, True)
                        Exit Sub
                    End If

                End If
            End If

            Dim srcPath As String = playItem.SrcPath

            '-- Check for empty path in playlists items
            If String.IsNullOrEmpty(srcPath) Then
                ' An item with no path returns here without playing or starting the timer, so the
                ' list does not move on by itself; the forward button still advances it.
                Exit Sub
            End If

            ' The delay becomes the playlist timer interval, which counts from the end or failure
            ' of this clip to the start of the next.
            Dim delayMS As Integer = CInt(playItem.DelayInSeconds)

            ' If delay is less than ## seconds, assume number is in seconds instead of millisec
            If delayMS < 1000 Then delayMS = delayMS * 1000
            If delayMS > 0 Then _playlistTimer.Interval = delayMS Else _playlistTimer.Interval = 100

            '-- Cancel any current player events
            If Not _playlistCancelled Then

                '-- Play the audio 
                Call PassMedia(srcPath, False, True, True, True)
                Call Me.UpdateNextItemInfo()
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub UpdateNextItemInfo()
        '-- initialize vars

        Dim previewFilePath As String = String.Empty

        ' Shows the item after the current one, wrapping to the first. For example, with 3 items
        ' and index 2, 3 > 3 is false, so item 0 is shown as next.
        If _playlistItems.Length > _currentPlaylistIndex + 1 Then
            previewFilePath = _playlistItems(_currentPlaylistIndex + 1).SrcPath
        ElseIf _playlistItems.Length > 0 AndAlso _playlistItems(0) IsNot Nothing Then
            previewFilePath = _playlistItems(0).SrcPath
        End If

        ' The label is only updated when the next file exists, so a missing next file leaves the
        ' previous text in place.
        If File.Exists(previewFilePath) Then
            Dim fileInfo As New IO.FileInfo(previewFilePath)

            ' Show for next item info
            Call SetLabelText_ThreadSafe(Me.lblNextClip, "Next: " & fileInfo.Name)
        End If

    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub StopMedia()
        '--  Show LOCKING.   No update to Show if Locked
        If Me.Locked = True Then Exit Sub


        '-- Attempt to use media player
        Try
            ' Only a player that is playing or paused is also released and its state set to
            ' Stopped. In the other states it is stopped and closed but kept, and the state is
            ' left as it was.
            If _mediaPlayer IsNot Nothing Then
                If _mediaState = uc_Audio.MediaState.Playing OrElse _mediaState = uc_Audio.MediaState.Paused Then
                    _mediaPlayer.Stop()
                    _mediaPlayer.Close()
                    _mediaState = uc_Audio.MediaState.Stopped
                    ' Stopping any item of a loaded playlist cancels the list, so the clip's end
                    ' does not start the next item.
                    If Not String.IsNullOrEmpty(_currentPlaylist) Then
                        ' Cancel this playlist if you hit "stop" on any item of the list
                        _playlistCancelled = True
                    End If

                    ' Unwire program Clip Text
                    Call SetLabelText_ThreadSafe(Me.lblProgDec, String.Empty)

                    ' Unwire the "current" position countdown text
                    Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)

                    ' Unwire the Next Item Countdown 

                    Call SetLabelText_ThreadSafe(Me.lblNextClip, String.Empty)

                    ' Releasing the reference makes the next PlayClip create a new player and lets
                    ' the fade and position timers see that nothing is loaded.
                    _mediaPlayer = Nothing
                Else    ' Not playing!
                    _mediaPlayer.Stop()
                    _mediaPlayer.Close()
                    ' Unwire program Clip Text
                    Call SetLabelText_ThreadSafe(Me.lblProgDec, String.Empty)

                    ' Unwire the "current" position countdown text
                    Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)

                    ' Unwire the Next Item Countdown 
                    Call SetLabelText_ThreadSafe(Me.lblNextClip, String.Empty)
                End If
            End If      '--  MediaPlayer IsNot Nothing
        Catch ex As Exception
            Call LOG.AddMSG("uc_Audio:StopMedia " & ex.Message, False)
            _mediaState = uc_Audio.MediaState.NotSet
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub PlayPause()
        ' Pressing either button toggles the player: Paused resumes, Playing pauses, and Stopped,
        ' Loaded or NotSet are left unchanged.
        If _mediaPlayer Is Nothing Then
            _mediaState = uc_Audio.MediaState.NotSet
            Exit Sub
        End If

        Try
            If _mediaState = uc_Audio.MediaState.Paused Then
                _mediaPlayer.Play()
                _mediaState = uc_Audio.MediaState.Playing
                ' The position timer is restarted on resume because a tick stops it and restarts
                ' it only while playing or paused.
                _positionTimer.Start()
            ElseIf _mediaState = uc_Audio.MediaState.Playing Then
                _mediaPlayer.Pause()
                _mediaState = uc_Audio.MediaState.Paused
            End If
        Catch ex As Exception
            Call LOG.AddMSG("PlayPause error: " & ex.Message, True)
            _mediaState = uc_Audio.MediaState.NotSet
        End Try

    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Function SecondsToTimeFormat(ByVal totalSeconds As Integer) As String
        ' Uses integer division and Mod, then formats both parts with two digits. For example, 125
        ' gives 2 and 5, so "02:05", and -75 gives minutes -1 and Mod -15, so "-01:15".
        Dim negative As Boolean = False
        Dim minutes As Integer = totalSeconds \ 60
        If minutes < 0 Then
            negative = True
            minutes = Math.Abs(minutes)
        End If

        Dim seconds As Integer = Math.Abs(totalSeconds Mod 60)
        If seconds < 0 Then
            negative = True
            seconds = Math.Abs(seconds)
        End If

        Return If(negative, "-", "") & String.Format("{0:D2}:{1:D2}", minutes, seconds)
    End Function

#End Region

#Region " SHOW MSG BOX FUNCTIONS "

    ''' <summary>
    ''' Blocks the caller with a modal dialog owned by frmUI and returns its result after disposing
    ''' the dialog.
    ''' </summary>
    Private Function ShowErrorMessage(ByVal message As String, ByVal title As String) As DialogResult
        '--  use DiaMsgBox
        Dim DiaMsg As New diaMsgBox(message, _
                                    title, True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        ShowErrorMessage = DiaMsg.ShowDialog(frmUI)
        If DiaMsg IsNot Nothing Then DiaMsg.Dispose()
    End Function

    ''' <summary>
    ''' Built with the same dialog settings as ShowErrorMessage. The playlist end handler treats
    ''' either OK or Yes as agreement.
    ''' </summary>
    Private Function ShowQuestion(ByVal message As String, ByVal title As String) As DialogResult

        '--  use DiaMsgBox
        Dim DiaMsg As New diaMsgBox(message, _
                                    title, True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
        ShowQuestion = DiaMsg.ShowDialog(frmUI)

        If DiaMsg IsNot Nothing Then DiaMsg.Dispose()
    End Function

#End Region


#Region " CONTROL/FORM EVENTS HANDLERS "

    ''' <summary>
    ''' BeginInvoke queues the update and returns at once, so a background caller does not wait for
    ''' the UI thread. A failure to queue is only logged.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal label As Label, ByVal text As String)
        If label.InvokeRequired Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Try : Me.BeginInvoke(d, New Object() {label, text}) : Catch ex As Exception : LOG.AddMSG("SetLabelText_ThreadSafe error: " & ex.Message, False) : End Try
        Else
            label.Text = text
        End If
    End Sub

    ''' <summary>
    ''' Same queued marshalling as the label helper, applied to a button's visibility.
    ''' </summary>
    Private Sub SetButtonVisible_ThreadSafe(ByVal button As Button, ByVal state As Boolean)
        If button.InvokeRequired Then
            Dim d As New SetButtonVisible_Delegate(AddressOf SetButtonVisible_ThreadSafe)
            Try : Me.BeginInvoke(d, New Object() {button, state}) : Catch ex As Exception : LOG.AddMSG("SetButtonVisible_ThreadSafe error: " & ex.Message, False) : End Try
        Else
            button.Visible = state
        End If
    End Sub

    ''' <summary>
    ''' Unlike the label and button helpers, this uses Invoke, so the caller waits until the timer
    ''' is really started or stopped before going on.
    ''' </summary>
    Private Sub ControlTimer_ThreadSafe(ByVal timer As Timer, ByVal state As Boolean)
        If Me.InvokeRequired Then
            Try : Me.Invoke(New ControlTimer_Delegate(AddressOf ControlTimer_ThreadSafe), New Object() {timer, state}) : Catch ex As Exception : LOG.AddMSG("ControlTimer_ThreadSafe error: " & ex.Message, False) : End Try
        Else
            timer.Enabled = state
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub _playlistTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _playlistTimer.Tick
        ' Disabled first so each started delay produces exactly one advance. The timer is started
        ' again only when the next clip ends, fails or is skipped.
        _playlistTimer.Enabled = False

        '-- Next Playlist Item
        If Not _playlistCancelled AndAlso _runningInPlaylistMode Then
            ' The index is bumped before processing, so moving past the last item hands the
            ' end-of-list decision to ProcessPlayList.
            _currentPlaylistIndex += 1
            Call ProcessPlayList()
        End If
    End Sub


    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub _positionTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _positionTimer.Tick
        ' Stopping at the start of the tick and restarting at the end means a slow tick cannot
        ' overlap the next one, and the countdown ends by itself once playback stops.
        _positionTimer.Stop()
        Try
            If _mediaPlayer IsNot Nothing AndAlso (_mediaState = uc_Audio.MediaState.Playing OrElse _mediaState = uc_Audio.MediaState.Paused) Then
                Dim posTS = _mediaPlayer.Position
                Dim posSecs As Double = posTS.TotalSeconds

                If _mediaPlayer.NaturalDuration.HasTimeSpan Then

                    Dim len As TimeSpan = _mediaPlayer.NaturalDuration.TimeSpan
                    Dim lenSecs As Double = len.TotalSeconds

                    ' Shows time remaining rounded by CInt. For example, a length of 200.4 s with
                    ' position 75.0 s gives 125.4, so 125 and "02:05"; at or past the end the
                    ' label is blanked.
                    If lenSecs > posSecs Then
                        Call SetLabelText_ThreadSafe(Me.lblPosition, SecondsToTimeFormat(CInt(lenSecs - posSecs)))
                    Else
                        Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)
                    End If

                End If
                _positionTimer.Start()
            Else
                ' Once no clip is playing or paused, the timer is not restarted, and the state is
                ' forced to Stopped even if it was Loaded or NotSet.
                _mediaState = uc_Audio.MediaState.Stopped
                Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)
            End If

        Catch ex As Exception
            Call LOG.AddMSG("Position timer error: " & ex.Message, True)
            Call SetLabelText_ThreadSafe(Me.lblPosition, "<->")
            _mediaState = uc_Audio.MediaState.Stopped
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub _fadeOutTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fadeOutTimer.Tick
        Try
            ' Each tick removes 0.05 from the current volume. Starting at 0.5, about 10 ticks
            ' bring it under 0.05, and then the timer stops and StopMedia closes the player.
            If _mediaPlayer IsNot Nothing Then
                Dim volPos As Double = _mediaPlayer.Volume
                If volPos >= 0.05 Then
                    volPos -= 0.05
                    _mediaPlayer.Volume = volPos
                Else
                    _fadeOutTimer.Stop()
                    Call StopMedia()
                End If
            Else
                ' With no player there is nothing to fade, so the timer shuts itself off instead
                ' of ticking forever.
                _fadeOutTimer.Stop()
                _mediaState = uc_Audio.MediaState.NotSet
            End If
        Catch ex As Exception
            Call LOG.AddMSG("Fade out timer error: " & ex.Message, True)
            _fadeOutTimer.Stop()
            Call Me.StopMedia()
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub _mediaPlayer_MediaEnded(ByVal sender As Object, ByVal e As System.EventArgs) Handles _mediaPlayer.MediaEnded
        ' The same end handling is reached from a missing file in PassMedia, so both paths share
        ' MediaEnded.
        Call Me.MediaEnded()
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub MediaEnded()
        ' The order of checks decides the outcome. A looping clip always restarts, even inside a
        ' playlist; otherwise an active playlist starts its delay timer; only if neither applies
        ' is the program cleared.
        Try
            If _looping Then
                _mediaPlayer.Position = New TimeSpan(0)
                _mediaPlayer.Play()

                _mediaState = uc_Audio.MediaState.Playing
            ElseIf Not _playlistCancelled AndAlso _runningInPlaylistMode Then
                ' The playlist does not jump straight to the next item. Starting the timer applies
                ' the item's delay before the tick advances the index.
                Call ControlTimer_ThreadSafe(_playlistTimer, True)
            Else
                '-- SET program var to NullString and Clear Label
                _programClip = String.Empty
                Call SetLabelText_ThreadSafe(Me.lblProgDec, String.Empty)

                '-- UnWire the "current" position timer
                _positionTimer.Enabled = False
                Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)


                _mediaState = uc_Audio.MediaState.Stopped
            End If

        Catch ex As Exception
            Call LOG.AddMSG("MediaEnded error: " & ex.Message, True)
            _mediaState = uc_Audio.MediaState.NotSet
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub _mediaPlayer_MediaFailed(ByVal sender As Object, ByVal e As System.Windows.Media.ExceptionEventArgs) Handles _mediaPlayer.MediaFailed
        ' A failed file in an active playlist starts the delay timer, so the list moves on to the
        ' next item.
        Call LOG.AddMSG("ucAudio->MediaFailed: " & e.ErrorException.Message, True)
        _mediaState = uc_Audio.MediaState.NotSet

        'SO we don't stall the playlist
        If Not _playlistCancelled AndAlso _runningInPlaylistMode Then
            ControlTimer_ThreadSafe(_playlistTimer, True)
        Else
            ' Shut it down!
            StopAudio()

            '-- SET program var to NullString and Clear Label
            _programClip = String.Empty
            Call SetLabelText_ThreadSafe(Me.lblProgDec, String.Empty)

            '-- UnWire the "current" position timer
            _positionTimer.Enabled = False
            Call SetLabelText_ThreadSafe(Me.lblPosition, String.Empty)

            _mediaState = uc_Audio.MediaState.Stopped
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub _mediaPlayer_MediaOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles _mediaPlayer.MediaOpened
        ' Turned on once the file is open, so the countdown can read NaturalDuration as soon as it
        ' is known.
        _positionTimer.Enabled = True
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub UcVolumeSlider_VolumeChange(ByVal systemVolume As Integer, ByVal mediaLevel As Double) Handles UcVolumeSlider.VolumeChange
        ' An event is applied only when a level really changed. The system level is applied first;
        ' if SetVolume throws, neither stored value is updated, so the same values are tried again
        ' on the next event.
        If systemVolume <> _lastSystemVolume OrElse mediaLevel <> _lastMediaVolume Then
            Try
                PC_VolumeControl.VolumeControl.SetVolume(systemVolume)
                _lastSystemVolume = systemVolume

                ' The media level is only remembered while a player exists. If no clip is loaded,
                ' PlayClip later picks up the slider level directly.
                If _mediaPlayer IsNot Nothing Then
                    _mediaPlayer.Volume = mediaLevel
                    _lastMediaVolume = mediaLevel
                End If
            Catch ex As Exception
                Call LOG.AddMSG("VolumeChange error: " & ex.Message, True)
            End Try
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub uc_Audio_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Closes the player and disposes the three timers created by this control when it is
        ' disposed.
        If _mediaPlayer IsNot Nothing Then
            _mediaPlayer.Close()
            _mediaPlayer = Nothing
            _mediaState = uc_Audio.MediaState.NotSet
        End If

        If _positionTimer IsNot Nothing Then _positionTimer.Dispose()
        If _fadeOutTimer IsNot Nothing Then _fadeOutTimer.Dispose()
        If _playlistTimer IsNot Nothing Then _playlistTimer.Dispose()
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub uc_Audio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Pushes the slider's saved system level to the device on load. If the volume control
            ' cannot be set, the slider is hidden and disabled so the operator cannot use it.
            PC_VolumeControl.VolumeControl.SetVolume(UcVolumeSlider.SystemVolumeLevel)
        Catch ex As Exception
            LOG.AddMSG("ucAudio->Load->SetVolume Failed, Hide Slider Control", True)
            UcVolumeSlider.Visible = False
            UcVolumeSlider.Enabled = False
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub lblAudioOutput_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblAudioOutput.Paint
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' Draws the header by hand: the whole label is filled with the audio channel colour, then
        ' the caption is centred on half the label width at the top.
        Using b As New SolidBrush(_ChannelColor_Audio)
            Try
                e.Graphics.FillRectangle(b, New Rectangle(0, 0, lblAudioOutput.Width, lblAudioOutput.Height))

                Using format As StringFormat = StringFormat.GenericTypographic
                    format.Alignment = StringAlignment.Center
                    e.Graphics.DrawString("Audio Output", _
                                          glob_Font_16, _
                                          Brushes.LightGray, _
                                          lblAudioOutput.Width / 2, _
                                          0, _
                                          format)
                End Using
            Catch ex As Exception
                Call LOG.AddMSG("lblAudioOutput_Paint error: " & ex.Message, False)
            End Try
        End Using

    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub picLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLock.Click
        ' Clicking the lock icon toggles the lock; the property setter also swaps the icon.
        Locked = Not Locked
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub cLblMBtn_Play_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Play.MouseUp
        ' Play and pause share PlayPause, so either button toggles whatever state the player is
        ' in, and both do nothing while locked.
        If Not Locked Then
            PlayPause()
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub cLblMBtn_Pause_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Pause.MouseUp
        If Not Locked Then
            PlayPause()
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub cLblMBtn_Stop_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Stop.MouseUp
        ' The stop button goes through StopAudio, which does its own lock check and fades out
        ' instead of cutting the clip off.
        Call StopAudio()
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub btnPL_Forward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPL_Forward.Click
        If Not Locked Then
            ' Stopping the timer first keeps a pending delayed advance from skipping a second item
            ' right after this manual step.
            _playlistTimer.Stop()
            _currentPlaylistIndex += 1
            Call ProcessPlayList()
        End If
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub btnPL_Forward_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPL_Forward.MouseEnter
        ' Hover feedback: MouseEnter shows the highlighted forward image, and MouseLeave below
        ' restores the normal one.
        Me.btnPL_Forward.Image = My.Resources.FWD_1029_OG

    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub btnPL_Forward_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPL_Forward.MouseLeave
        Me.btnPL_Forward.Image = My.Resources.FWD_1029
    End Sub

    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------
    Private Sub tmrPosition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPosition.Tick

    End Sub

    Private Sub tmrPlaylist_Tick(sender As Object, e As EventArgs) Handles tmrPlaylist.Tick

    End Sub

#End Region
End Class
