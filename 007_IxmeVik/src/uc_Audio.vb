' User control that plays one audio clip at a time through a WPF MediaPlayer, either passed
' directly by a button or stepped through from an XML playlist, and shows the clip name, the
' remaining time and the next playlist item. PassMedia moves a file into the program slot and
' calls playClip, which opens and starts the single shared player. The player's MediaEnded and
' MediaFailed events then either loop the clip, start tmrPlaylist so its tick advances
' CurrentPlayLstItem and calls ProcessPlayList again, or clear the display. PlaylistCancel and
' RunningInPlayListMode are the shared flags that decide whether that cycle continues. StopAudio
' ends it by fading the volume down in tmrFadeOut before StopMedia closes the player, and the
' Locked flag blocks most user-facing entry points while playlist-driven calls still get through.
Imports PC_VolumeControl

Public Class uc_Audio

    ''' <summary>
    ''' Path waiting in the preview slot; an empty string means no preview. PassMedia and
    ''' MovePreviewToProgram move it into ProgramClip.
    ''' </summary>
    Private PreviewClip As String
    ''' <summary>
    ''' Path currently sent to the player. ProcessPlayList compares a scheduled item against it to
    ''' stop that item once it is outside its window, and the end and failure handlers reset it to
    ''' empty.
    ''' </summary>
    Private ProgramClip As String
    ''' <summary>
    ''' Read by myAudio_MediaEnded to choose between replaying the clip and ending it; each playClip
    ''' call sets it.
    ''' </summary>
    Private Looping As Boolean = False
    ''' <summary>
    ''' Single player shared by every clip. Because it is declared WithEvents, assigning a new
    ''' instance hooks MediaEnded, MediaFailed and MediaOpened, and setting it to Nothing unhooks
    ''' them.
    ''' </summary>
    Private WithEvents myAudio As System.Windows.Media.MediaPlayer
    Private myFadeIn As Boolean
    Private bBusyPlaying As Boolean = False
    ''' <summary>
    ''' Tracked by hand alongside myAudio. tmrPosition and PlayPause branch on it, so each Play,
    ''' Pause, Stop or Close call also updates it.
    ''' </summary>
    Private msAudioState As myMediaState
    Private myLocked As Boolean = False

    ''' <summary>
    ''' When True, PassMedia (non-playlist calls), PassPlayList, StopAudio, StopMedia, the forward
    ''' button and play/pause all return without acting; playlist-driven PassMedia calls still play.
    ''' </summary>
    Public Property Locked() As Boolean
        Get

            Return myLocked

        End Get
        Set(ByVal value As Boolean)

            myLocked = value

            If myLocked Then
                ' Clone gives the picture box its own copy of the resource image for the current
                ' state.
                picLock.BackgroundImage = My.Resources.lock.Clone()
            Else
                picLock.BackgroundImage = My.Resources.lock_off_disabled.Clone()
            End If

        End Set
    End Property

    Private Property AudioFile() As String
        Get
            Return myAudioPath
        End Get
        Set(ByVal value As String)
            myAudioPath = value
        End Set
    End Property
    Private myAudioPath As String
    ''' <summary>
    ''' Path of the loaded playlist file. PassPlayList compares against it to resume instead of
    ''' reloading, and StopAudio clears it so the next call reloads from the first item.
    ''' </summary>
    Private CurrentPlaylist As String = ""
    Private FirstRun As Boolean
    Private Loop_Playlist As Boolean
    ''' <summary>
    ''' True while an XML playlist drives playback. MediaEnded and MediaFailed start tmrPlaylist
    ''' only when it is set and PlaylistCancel is not.
    ''' </summary>
    Private RunningInPlayListMode As Boolean
    ''' <summary>
    ''' Set by user calls to PassMedia, by StopAudio and by StopMedia (when a playlist is loaded) to
    ''' halt the playlist. tmrPlaylist_Tick, ProcessPlayList and the media event handlers all check
    ''' it.
    ''' </summary>
    Private PlaylistCancel As Boolean
    Private QueuedPLayListSRC As String = ""
    ''' <summary>
    ''' Items of the loaded playlist; Nothing when no playlist is loaded or the file could not be
    ''' read.
    ''' </summary>
    Private myPlayList As clsPlayFile2XML.PlayListItem()
    ''' <summary>
    ''' Index into myPlayList of the current item. tmrPlaylist_Tick and the forward button advance
    ''' it, and it may run one past the end, which ProcessPlayList treats as the end of the list.
    ''' </summary>
    Private CurrentPlayLstItem As Integer
    Private bTimerFired As Boolean


    ''' <summary>
    ''' Sends a clip to the player. Because Force2Program is overwritten with True, an existing file
    ''' is first placed in PreviewClip and then matches it on the next check, so it moves straight
    ''' to ProgramClip and plays. The Looping parameter shadows the field and is passed on to
    ''' playClip.
    ''' </summary>
    Public Sub PassMedia(ByVal AudioPath As String, Optional ByVal Looping As Boolean = False, _
            Optional ByVal Force2Program As Boolean = False, Optional ByVal CalledByPlaylistEng As Boolean = False, Optional ByVal bFadeInOut As Boolean = False)

        Force2Program = True

        If Not CalledByPlaylistEng And Locked Then
            'for non-playlist calls (button clicked) dont pass media if locked
            'for playlist calls proceed with call
            Exit Sub
        End If

        myFadeIn = bFadeInOut

        If Not CalledByPlaylistEng Then
            PlaylistCancel = True 'dont let the playlist run once a new clip is passed via NON PLAYLIST CALL
            SetLabelText_ThreadSafe(lblNextClip, "")
        Else
            ' Playlist calls reopen the playlist cycle, so the end of this clip can start
            ' tmrPlaylist.
            PlaylistCancel = False
        End If

        If System.IO.File.Exists(AudioPath) Then
            'File exists, determine where to send the file two Preview or Program

            If Force2Program Then
                'Force to Program from playlistengine
                PreviewClip = AudioPath 'trigger event below will place it in preview
            End If

            If PreviewClip = "" Then
                'no preview clip set
                PreviewClip = AudioPath
                SetLabelText_ThreadSafe(lblPrevDec, IO.Path.GetFileNameWithoutExtension(PreviewClip))
            ElseIf AudioPath = PreviewClip Then
                'same file passed, toggle from PREVIEW to PROGRAM
                PreviewClip = ""
                SetLabelText_ThreadSafe(lblPrevDec, "")
                ProgramClip = AudioPath

                If System.IO.File.Exists(ProgramClip) Then
                    SetLabelText_ThreadSafe(lblProgDec, IO.Path.GetFileNameWithoutExtension(ProgramClip))
                    ' Looping here is the parameter; playlist calls pass False, so their clips end
                    ' and let MediaEnded advance the list.
                    playClip(ProgramClip, Looping)
                End If

            Else
                'new MO file passed replaces it self in PREVIEW
                PreviewClip = AudioPath
                SetLabelText_ThreadSafe(lblPrevDec, IO.Path.GetFileNameWithoutExtension(PreviewClip))
            End If
        Else
            'File ['  AudioPath  ']  DOES NOT Exist
            'User would see a message 
            Dim msg As New diaMsgBox("Source File Not Found." & vbCrLf & "Please be sure it has not been moved or deleted" & vbCrLf & _
                                     "We suggest you clear this button and reImport the clip.", _
                                     "Missing Audio File", True, True, False, True, False, 1.0)

            ' Modal: execution waits here until the user closes the box, and both clip slots stay
            ' as they were.
            msg.ShowDialog(My.Forms.frmUI)
            If msg IsNot Nothing Then msg.Dispose()

            LOG.AddMSG(Now & " -Audio PassMedia File=" & AudioPath & " -FileMissing", False)
        End If

    End Sub

    ''' <summary>
    ''' Starts or resumes an XML playlist. The same path as CurrentPlaylist resumes at
    ''' CurrentPlayLstItem without rereading the file; any other path resets the list and index,
    ''' reads the file and starts at item 0.
    ''' </summary>
    Public Sub PassPlayList(ByVal PlayFilePath As String, ByVal argLoopPlaylist As Boolean)

        If Locked Then
            Exit Sub
        End If

        If PlayFilePath = CurrentPlaylist Then
            'user tries to start the same playlist

            Loop_Playlist = argLoopPlaylist
            RunningInPlayListMode = True
            PlaylistCancel = False
            ProcessPlayList()

        Else

            ' Cleared before the read, so a failed or empty file leaves no stale items behind.
            myPlayList = Nothing
            CurrentPlayLstItem = 0

            Dim playfileinfo As New IO.FileInfo(PlayFilePath)
            Dim playfilename As String = ""
            If playfileinfo IsNot Nothing Then
                playfilename = playfileinfo.Name
            End If


            If IO.File.Exists(PlayFilePath) Then
                ' Set before the read succeeds. After a failed read the same path therefore takes
                ' the resume branch, where ProcessPlayList finds myPlayList Nothing and turns
                ' playlist mode off.
                CurrentPlaylist = PlayFilePath

                Loop_Playlist = argLoopPlaylist
                'the passed XML file is the playlist
                Dim PlayFile As New clsPlayFile2XML
                PlayFile.PlayFilePath = PlayFilePath

                Dim reader As System.IO.StreamReader
                Dim serializer As New System.Xml.Serialization.XmlSerializer(PlayFile.GetType)
                reader = New System.IO.StreamReader(PlayFilePath)
                Dim xmlSettings As New System.Xml.XmlReaderSettings
                ' DTD processing is prohibited and no resolver is set, so the reader refuses DTDs
                ' and fetches no external resources while the file is deserialized.
                xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                xmlSettings.XmlResolver = Nothing
                Dim playReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(reader, xmlSettings)
                Try
                    PlayFile = CType(serializer.Deserialize(playReader), clsPlayFile2XML)
                Catch ex As Exception
                    LOG.AddMSG("uc_Audio->PassPlayList Cannot read play file [" & ex.Message & "]", True)
                    PlayFile = Nothing
                End Try
                ' Closed after the Try, so the file is released after both a successful read and a
                ' caught deserialization error.
                playReader.Close()
                reader.Close()
                serializer = Nothing
                reader.Dispose()
                reader = Nothing


                ' A failed read or a file without items returns without a message; only a
                ' deserialization error reaches the log.
                If PlayFile Is Nothing Then


                    Exit Sub
                End If

                If PlayFile.arPlayListItems Is Nothing Then


                    Exit Sub
                End If


                myPlayList = PlayFile.arPlayListItems


                RunningInPlayListMode = True
                PlaylistCancel = False
                CurrentPlayLstItem = 0
                btnPL_Forward.Visible = True

                QueuedPLayListSRC = ""

                ProcessPlayList()
            Else
                'PLAYFILE DOES NOT EXIST
                Dim msg As New diaMsgBox("The Playlist you have selected does not exist." & vbCrLf & "We recommend you clear this button and save the button page again", "Missing File", True, True, False, True, False, 1.0)
                msg.ShowDialog(My.Forms.frmUI)
                If msg IsNot Nothing Then msg.Dispose()
                msg = Nothing
            End If

        End If
    End Sub

    ''' <summary>
    ''' Plays the item at CurrentPlayLstItem, sets tmrPlaylist's interval to that item's delay and
    ''' updates the Next label. It never enables the timer itself; myAudio_MediaEnded or MediaFailed
    ''' does that when the clip ends, so the delay runs after the clip rather than from its start.
    ''' </summary>
    Private Sub ProcessPlayList()
        If myPlayList Is Nothing Then
            RunningInPlayListMode = False
            PlaylistCancel = True
            SetLabelText_ThreadSafe(lblNextClip, "")
            SetButtonVisible_ThreadSafe(btnPL_Forward, False)
            Exit Sub
        Else
            SetButtonVisible_ThreadSafe(btnPL_Forward, True)
        End If

        ' The index is past the last item. With looping on, it wraps to 0 and falls through to
        ' play item 0 in this same call. Otherwise playlist mode ends and the user is asked; both
        ' answers just return, and a Yes only resets the index for the next button press.
        If CurrentPlayLstItem > myPlayList.Length - 1 Then
            'end of playlist
            'check if loop checked
            'or prompt

            If Loop_Playlist Then
                CurrentPlayLstItem = 0
            Else
                RunningInPlayListMode = False
                PlaylistCancel = True

                Dim msg As New diaMsgBox("Your AUDIO Playlist has reached the end." & vbCrLf & "Would you like to start over from the beginning?" & vbCrLf & "NOTE: You will need to click the button again after reset.", "Reset Playlist", True, True, False, True, False, 1.0)
                Dim DR As DialogResult
                DR = msg.ShowDialog(My.Forms.frmUI)
                If msg IsNot Nothing Then msg.Dispose()
                msg = Nothing

                If DR = Windows.Forms.DialogResult.OK Or DR = Windows.Forms.DialogResult.Yes Then
                    CurrentPlayLstItem = 0
                    Exit Sub
                Else
                    Exit Sub
                End If

            End If
        End If
        If CurrentPlayLstItem <= myPlayList.Length - 1 Then
            'we are under range so proceed

            If myPlayList(CurrentPlayLstItem).Scheduled Then
                'scheduled item run only if in DATE TIME
                Dim ttime As DateTime = Now
                ' Strict comparisons: an item plays only when now is after StartDateTime and
                ' before EndDateTime, and a time equal to either bound skips it.
                If ttime > myPlayList(CurrentPlayLstItem).StartDateTime And ttime < myPlayList(CurrentPlayLstItem).EndDateTime Then
                    'proceed with play scheduled item
                Else
                    'last item might still playing so let it
                    If myPlayList(CurrentPlayLstItem).SrcPath = ProgramClip Then
                        ' The clip in the program slot is this out-of-window item, so it is
                        ' stopped. StopMedia does nothing while the control is locked.
                        StopMedia()
                    End If

                    'out of schedule time for this item SKIP
                    Exit Sub
                End If

            End If


            Dim PlaySRC As String = myPlayList(CurrentPlayLstItem).SrcPath
            ' An item with no source path halts the list here, in the same way as a skipped
            ' scheduled item.
            If PlaySRC = "" Then
                Exit Sub
            End If

            ' DelayInSeconds values under 1000 are treated as seconds and converted to
            ' milliseconds, while larger ones are used as milliseconds: 5 gives 5000 ms and 1500
            ' gives 1500 ms. Zero or negative values become 1 ms through Math.Max, since a Forms
            ' Timer interval must be positive.
            Dim delay As Integer = CInt(myPlayList(CurrentPlayLstItem).DelayInSeconds)
            If delay < 1000 Then
                delay = delay * 1000
            End If
            tmrPlaylist.Interval = Math.Max(1, delay)


            ' Checked after the interval is set, so a cancelled playlist keeps its index and
            ' interval but plays nothing.
            If PlaylistCancel Then
                Exit Sub
            End If

            ' Arguments: no looping, playlist caller (bypasses Locked and reopens the cycle), fade
            ' flag on.
            PassMedia(PlaySRC, False, True, True, True)

            'Update Playlist info label with NEXT event

            Dim myNextClipPath As String = ""

            ' The next item is the following index, or item 0 when the current item is last, even
            ' when Loop_Playlist is off.
            If Not myPlayList.Length <= CurrentPlayLstItem + 1 Then
                myNextClipPath = myPlayList(CurrentPlayLstItem + 1).SrcPath
            ElseIf myPlayList.Length > 0 Then
                If myPlayList(0) IsNot Nothing Then
                    myNextClipPath = myPlayList(0).SrcPath
                End If
            End If

            ' The label changes only when the next file exists; otherwise it keeps its previous
            ' text.
            If System.IO.File.Exists(myNextClipPath) Then
                Dim myClipinfo As New IO.FileInfo(myNextClipPath)

                SetLabelText_ThreadSafe(lblNextClip, "Next: " & myClipinfo.Name)
                Exit Sub

            End If

        End If
    End Sub
    ''' <summary>
    ''' One-shot: disabling the timer first means each enable from a media event produces a single
    ''' advance to the next item.
    ''' </summary>
    Private Sub tmrPlaylist_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPlaylist.Tick
        tmrPlaylist.Enabled = False
        If Not PlaylistCancel Then
            If RunningInPlayListMode Then
                CurrentPlayLstItem += 1
                ProcessPlayList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Skips ahead whether or not the current clip has ended, and stopping the timer keeps a
    ''' pending tick from advancing a second time. While PlaylistCancel is set, the index still
    ''' moves but ProcessPlayList returns before playing.
    ''' </summary>
    Private Sub btnPL_Forward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPL_Forward.Click

        If Locked Then Exit Sub

        tmrPlaylist.Stop()
        CurrentPlayLstItem += 1
        ProcessPlayList()
    End Sub

    Private Sub btnPL_Forward_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPL_Forward.MouseEnter
        ' Hover swaps in the highlighted image, and MouseLeave restores the normal one.
        btnPL_Forward.Image = My.Resources.FWD_1029_OG.Clone
    End Sub

    Private Sub btnPL_Forward_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPL_Forward.MouseLeave
        btnPL_Forward.Image = My.Resources.FWD_1029.Clone

    End Sub

    ''' <summary>
    ''' Loads AudioPath on the shared player and starts it; only .mp3 and .wav extensions are
    ''' accepted, in any letter case. The first call creates the MediaPlayer, and later calls stop,
    ''' close and reopen the existing one. A failed reopen discards the player, so the next call
    ''' creates a new one.
    ''' </summary>
    Private Sub playClip(ByVal AudioPath As String, Optional ByVal LoopClip As Boolean = True)
        If Not System.IO.File.Exists(AudioPath) Then Exit Sub

        Looping = LoopClip
        Dim ext As String

        ' New Uri needs an absolute file path, and it is built outside the Try blocks.
        Dim k As New IO.FileInfo(AudioPath)
        ext = k.Extension
        ext = UCase(ext)
        If ext = ".MP3" Or ext = ".WAV" Then
            Dim u As New Uri(AudioPath)

            If myAudio Is Nothing Then
                'start loading a new file for audio (FIRST TIME)
                Dim hasError As Boolean = False
                Try
                    myAudio = New System.Windows.Media.MediaPlayer

                    myAudio.Open(u)
                    u = Nothing
                    msAudioState = myMediaState.Loaded
                Catch ex As Exception
                    Dim Msg As String = ""
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            Msg = ex.Message
                        End If
                    End If
                    LOG.AddMSG("uc_Audio->playClip ErrorDuring Instance [" & Msg & "]", True)
                    SetLabelText_ThreadSafe(lblProgDec, "CANNOT CREATE PLAYER")
                    msAudioState = myMediaState.NotSet
                    hasError = True
                End Try

                If hasError Then
                    Exit Sub
                End If

            Else
                Dim hasError As Boolean = False

                ' Stopping any fade first keeps a fade started by StopAudio from lowering the new
                ' clip's volume and then closing it through StopMedia.
                tmrFadeOut.Stop()
                myAudio.Stop()
                myAudio.Close()
                msAudioState = myMediaState.Stopped

                Try
                    myAudio.Open(u)
                Catch ex As Exception
                    hasError = True
                End Try

                u = Nothing

                If hasError Then
                    If myAudio IsNot Nothing Then
                        myAudio.Stop()
                        myAudio.Close()
                        myAudio = Nothing
                    End If

                    msAudioState = myMediaState.NotSet

                Else
                    msAudioState = myMediaState.Loaded
                End If

            End If

            ' Reached with a player only after a successful open. The volume is reset from the
            ' slider each time because a fade-out may have left it near zero.
            If myAudio IsNot Nothing Then

                Try
                    myAudio.Volume = UcVolumeSlider.MediaVolumeLevel
                    myAudio.Play()
                    msAudioState = myMediaState.Playing
                Catch ex As Exception
                    Dim Msg As String = ""
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            Msg = ex.Message
                        End If
                    End If
                    LOG.AddMSG("uc_Audio->playClip Error during VolumeSet() andor Play() [" & Msg & "]", True)
                    SetLabelText_ThreadSafe(lblProgDec, "CANNOT PLAY FILE")
                    msAudioState = myMediaState.NotSet
                End Try

            End If

        Else
            SetLabelText_ThreadSafe(lblProgDec, "INVALID FILE TYPE")
            msAudioState = myMediaState.NotSet
        End If
    End Sub

    ''' <summary>
    ''' Applies dVol to the player when one exists; it runs on the caller's thread.
    ''' </summary>
    Private Sub setVolume_ThreadSafe(ByVal dVol As Double)
        If Not myAudio Is Nothing Then
            myAudio.Volume = dVol
        End If
    End Sub

    ''' <summary>
    ''' Promotes the preview clip to program and plays it looping. Unlike PassMedia it does not
    ''' check Locked, and it sets the labels' Text directly.
    ''' </summary>
    Public Sub MovePreviewToProgram()
        If System.IO.File.Exists(PreviewClip) Then
            ProgramClip = PreviewClip
            PreviewClip = ""
            lblPrevDec.Text = ""
            Dim TmpLbl As New IO.FileInfo(ProgramClip)
            lblProgDec.Text = TmpLbl.Name
            playClip(ProgramClip, True)
        End If
    End Sub
    ''' <summary>
    ''' Closes the player unless the control is locked. A playing player is closed and released, so
    ''' playClip creates a fresh one and the old instance's events stop firing. In any other state
    ''' the player is closed but the instance is kept. Only the playing branch cancels a loaded
    ''' playlist.
    ''' </summary>
    Private Sub StopMedia()

        If Locked Then
            Exit Sub
        End If

        If Not myAudio Is Nothing Then
            If msAudioState = myMediaState.Playing Then
                Try
                    myAudio.Stop()
                    myAudio.Close()
                    msAudioState = myMediaState.Stopped

                    If Not CurrentPlaylist = "" Then
                        'The playlist is running so dont let it run
                        PlaylistCancel = True
                    End If

                Catch ex As Exception
                    LOG.AddMSG("uc_Audio:StopMedia " & ex.Message, False)
                    msAudioState = myMediaState.NotSet
                End Try

                lblProgDec.Text = ""
                lblPosition.Text = ""
                lblNextClip.Text = ""

                ' Released even if Stop or Close threw, and the state ends as Stopped whatever the
                ' catch set.
                myAudio = Nothing
                msAudioState = myMediaState.Stopped
            Else

                myAudio.Stop()
                myAudio.Close()
                msAudioState = myMediaState.Stopped

                lblProgDec.Text = ""
                lblPosition.Text = ""
                lblNextClip.Text = ""

            End If
        End If


    End Sub


    ''' <summary>
    ''' Shows the remaining seconds with one decimal. The timer stops itself on entry and re-arms
    ''' only while playing or paused, so it goes quiet once playback ends until MediaOpened or a
    ''' resume starts it again.
    ''' </summary>
    Private Sub tmrPosition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPosition.Tick
        tmrPosition.Stop()
        tmrPosition.Enabled = False

        Dim hasError As Boolean = False
        Dim ErrMsg As String = ""

        Try
            If myAudio Is Nothing = False And (msAudioState = myMediaState.Playing Or msAudioState = myMediaState.Paused) Then

                Dim Start, Ends As Double

                Start = myAudio.Position.TotalSeconds

                ' NaturalDuration can lack a TimeSpan, for example before the media has opened;
                ' that case logs and retries on the next tick.
                If myAudio.NaturalDuration.HasTimeSpan Then

                    Ends = myAudio.NaturalDuration.TimeSpan.TotalSeconds

                    ' Example: a 120 s clip at position 30.5 s shows 89.5. At or past the end, the
                    ' label is blanked.
                    If Ends > Start Then
                        Dim SL As String = String.Format("{0,3:f1}", Ends - Start)
                        lblPosition.Text = SL
                        SL = Nothing
                    Else
                        lblPosition.Text = ""
                    End If

                    Start = Nothing
                    Ends = Nothing


                Else
                    'ERROR myAudio.NaturalDuration does not have time offset 
                    LOG.AddMSG("ucAudio->tmrPosition-> Natural duration did not have TimeSpan, try again [" & myAudio.Source.ToString & "]", False)
                End If

                tmrPosition.Enabled = True
            Else
                ' Neither playing nor paused, so the timer stays off.
                msAudioState = myMediaState.Stopped
            End If
        Catch ex As Exception
            hasError = True
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    ErrMsg = ex.Message
                End If
            End If

        End Try

        ' After any error the timer is left off and the label shows the error marker.
        If hasError Then

            LOG.AddMSG("ucAudio->tmrPosition: " & ErrMsg.ToString, True)
            lblPosition.Text = "<->"

            msAudioState = myMediaState.Stopped

        End If
    End Sub

    ''' <summary>
    ''' Last values sent, used to skip repeated events. Starting at -1 lets the first event through
    ''' unless the slider reports -1.
    ''' </summary>
    Private iLastsystemVolSet As Integer = -1
    Private dLastMediaVolSet As Double = -1

    ''' <summary>
    ''' Applies the slider's system level through VolumeControl and its media level to the player. A
    ''' failed system call also skips the media level and leaves both last values unchanged, so the
    ''' same values are tried again on the next event.
    ''' </summary>
    Private Sub UcVolumeSlider_VolumeChange(SysVolume As Integer, MediaLevel As Double) Handles UcVolumeSlider.VolumeChange

        If SysVolume <> iLastsystemVolSet Or MediaLevel <> dLastMediaVolSet Then

            Dim hasError As Boolean = False

            Try
                VolumeControl.SetVolume(SysVolume)
            Catch ex As Exception

                hasError = True
            End Try

            If hasError Then
                LOG.AddMSG("ucVolumeSlider->VolChanged->Failed to set Volume", True)

            Else

                iLastsystemVolSet = SysVolume
                If myAudio IsNot Nothing Then
                    myAudio.Volume = MediaLevel
                    dLastMediaVolSet = MediaLevel
                Else
                    ' With no player, only the system volume was applied; playClip reads the
                    ' slider's level when the next clip starts.
                    msAudioState = myMediaState.NotSet
                End If


            End If

        End If


    End Sub

    ''' <summary>
    ''' Only updates myFadeIn, the same field PassMedia sets from bFadeInOut.
    ''' </summary>
    Public Sub SetFade(ByVal FadeOn As Boolean)
        myFadeIn = FadeOn
    End Sub

    ''' <summary>
    ''' Closes the player along with the control, and setting it to Nothing unhooks its event
    ''' handlers.
    ''' </summary>
    Private Sub uc_Audio_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If myAudio IsNot Nothing Then
            myAudio.Close()
            myAudio = Nothing
            msAudioState = myMediaState.NotSet
        End If
    End Sub

    ''' <summary>
    ''' Applies the slider's starting system level. If VolumeControl fails, the slider is hidden and
    ''' disabled.
    ''' </summary>
    Private Sub uc_Audio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim hasError As Boolean = False

        Try
            VolumeControl.SetVolume(UcVolumeSlider.SystemVolumeLevel)
        Catch ex As Exception

            hasError = True
        End Try

        If hasError Then
            LOG.AddMSG("ucAudio->Load->SetVolume Failed, Hide Slider Control", True)
            UcVolumeSlider.Visible = False
            UcVolumeSlider.Enabled = False
        End If

    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Owner-draws the header: a vertical gradient from white at the top to dark grey at the
    ''' bottom, then "Audio Output" centred horizontally along the top edge.
    ''' </summary>
    Private Sub lblAudioOutput_Paint(sender As Object, e As PaintEventArgs) Handles lblAudioOutput.Paint
        Dim FirstColor As Color = Color.White
        Dim secondColor As Color = Color.FromArgb(255, 48, 48, 48)

        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim lgBrush As New Drawing2D.LinearGradientBrush( _
          New Point(CInt(lblAudioOutput.Width / 2), 0), _
          New Point(CInt(lblAudioOutput.Width / 2), lblAudioOutput.Height), _
          FirstColor, secondColor)

        FirstColor = Nothing
        secondColor = Nothing

        e.Graphics.FillRectangle(lgBrush, New Rectangle(0, 0, lblAudioOutput.Width, lblAudioOutput.Height))

        lgBrush.Dispose()

        Dim f As StringFormat = StringFormat.GenericTypographic
        f.Alignment = StringAlignment.Center

        e.Graphics.DrawString("Audio Output", glob_Font_16, Brushes.Black, CSng(lblAudioOutput.Width / 2), 0, f)
        f.Dispose()
        f = Nothing
    End Sub

    ''' <summary>
    ''' Marshals the text change onto the control's UI thread. BeginInvoke is asynchronous, so when
    ''' called from another thread the text is set after this method returns.
    ''' </summary>
    Public Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
        If (Label.InvokeRequired) Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            Me.BeginInvoke(d, New Object() {Label, text})
        Else
            Label.Text = text
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as SetLabelText_ThreadSafe, applied to button visibility.
    ''' </summary>
    Public Delegate Sub SetButtonVisible__Delegate(ByVal button As Button, ByVal bState As Boolean)
    Private Sub SetButtonVisible_ThreadSafe(ByVal button As Button, ByVal bState As Boolean)
        If (button.InvokeRequired) Then
            Dim d As New SetButtonVisible__Delegate(AddressOf SetButtonVisible_ThreadSafe)
            Me.BeginInvoke(d, New Object() {button, bState})
        Else
            button.Visible = bState
        End If
    End Sub
    ''' <summary>
    ''' Run through Me.Invoke by the media event handlers, so tmrPlaylist is enabled on the UI
    ''' thread, where a Forms Timer ticks.
    ''' </summary>
    Public Delegate Sub ControltmrPlaylistTimer_Delegate(ByVal Timer As Timer, ByVal bState As Boolean)
    Private Sub ControltmrPlaylistTimer(ByVal Timer As Timer, ByVal bState As Boolean)
        Timer.Enabled = bState
    End Sub

    ''' <summary>
    ''' Toggles Locked, which also swaps the lock icon.
    ''' </summary>
    Private Sub picLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLock.Click
        If Locked Then
            Locked = False


        Else
            Locked = True

        End If
    End Sub

    ''' <summary>
    ''' Runs at every clip end. A looping clip rewinds to zero and plays again. In playlist mode
    ''' tmrPlaylist is started, and its first tick, after the item's delay, moves to the next
    ''' item. A clip passed by hand has set PlaylistCancel, so its end only clears the labels.
    ''' </summary>
    Private Sub myAudio_MediaEnded(sender As Object, e As EventArgs) Handles myAudio.MediaEnded
        If Looping Then
            myAudio.Position = New TimeSpan(0)
            myAudio.Play()

            msAudioState = myMediaState.Playing
        Else

            If Not PlaylistCancel Then
                If RunningInPlayListMode Then
                    ' Invoke blocks until the UI thread has enabled the timer; its interval was
                    ' set by ProcessPlayList when this item started.
                    Me.Invoke(New ControltmrPlaylistTimer_Delegate(AddressOf ControltmrPlaylistTimer), Me.tmrPlaylist, True)
                Else
                    ProgramClip = ""
                    SetLabelText_ThreadSafe(lblProgDec, "")
                    tmrPosition.Enabled = False
                    SetLabelText_ThreadSafe(lblPosition, "")

                    msAudioState = myMediaState.Stopped
                End If
            Else
                ProgramClip = ""
                SetLabelText_ThreadSafe(lblProgDec, "")
                tmrPosition.Enabled = False
                SetLabelText_ThreadSafe(lblPosition, "")

                msAudioState = myMediaState.Stopped
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handled like a clip end. In playlist mode the timer moves past the failed item after its
    ''' delay; otherwise StopAudio fades and stops, which also cancels the playlist and clears
    ''' CurrentPlaylist.
    ''' </summary>
    Private Sub myAudio_MediaFailed(sender As Object, e As System.Windows.Media.ExceptionEventArgs) Handles myAudio.MediaFailed
        msAudioState = myMediaState.NotSet
        LOG.AddMSG("ucAudio->myAudio->MediaFailed", True)

        If Not PlaylistCancel Then
            If RunningInPlayListMode Then
                Me.Invoke(New ControltmrPlaylistTimer_Delegate(AddressOf ControltmrPlaylistTimer), Me.tmrPlaylist, True)
            Else
                StopAudio()
                ProgramClip = ""
                SetLabelText_ThreadSafe(lblProgDec, "")
                tmrPosition.Enabled = False
                SetLabelText_ThreadSafe(lblPosition, "")

                msAudioState = myMediaState.Stopped
            End If
        Else
            StopAudio()
            ProgramClip = ""
            SetLabelText_ThreadSafe(lblProgDec, "")
            tmrPosition.Enabled = False
            SetLabelText_ThreadSafe(lblPosition, "")

            msAudioState = myMediaState.Stopped
        End If
    End Sub

    ''' <summary>
    ''' Position updates start only once the media has opened, because the remaining time needs
    ''' NaturalDuration.
    ''' </summary>
    Private Sub myAudio_MediaOpened(sender As Object, e As EventArgs) Handles myAudio.MediaOpened
        tmrPosition.Enabled = True
    End Sub

    Private Sub cLblMBtn_Play_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Play.MouseUp
        If Locked Then Exit Sub
        PlayPause()
    End Sub

    Private Sub cLblMBtn_Pause_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Pause.MouseUp
        If Locked Then Exit Sub
        PlayPause()
    End Sub

    ''' <summary>
    ''' Toggles between Paused and every other state: Playing, Loaded and Stopped all go to Pause.
    ''' Only a resume restarts tmrPosition, which stays armed while paused.
    ''' </summary>
    Private Sub PlayPause()

        If Not myAudio Is Nothing Then
            If msAudioState = myMediaState.Paused Then
                myAudio.Play()
                msAudioState = myMediaState.Playing
                tmrPosition.Start()
            Else
                myAudio.Pause()
                msAudioState = myMediaState.Paused
            End If
        Else
            msAudioState = myMediaState.NotSet
        End If
    End Sub
    ''' <summary>
    ''' No Locked check here; StopAudio makes it.
    ''' </summary>
    Private Sub cLblMBtn_Stop_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_Stop.MouseUp
        StopAudio()
    End Sub

    ''' <summary>
    ''' Starts a fade-out instead of stopping at once, and cancels the playlist immediately;
    ''' tmrFadeOut_Tick calls StopMedia once the volume is near zero. Clearing CurrentPlaylist makes
    ''' the next PassPlayList reload its file from item 0.
    ''' </summary>
    Public Sub StopAudio()


        If Locked Then
            Exit Sub
        End If

        ' Each 25 ms tick lowers the volume by 0.05, so a clip at full volume 1.0 fades in about
        ' 20 ticks, roughly half a second.
        tmrFadeOut.Interval = 25
        tmrFadeOut.Start()
        lblPosition.Text = ""
        lblNextClip.Text = ""
        PlaylistCancel = True
        CurrentPlaylist = ""
        tmrPlaylist.Enabled = False
        btnPL_Forward.Visible = False

    End Sub

    ''' <summary>
    ''' Created in code. playClip stops it before each new clip, and it stops itself when the fade
    ''' is done.
    ''' </summary>
    Private WithEvents tmrFadeOut As New Timer
    Private Sub tmrFadeOut_Tick(sender As System.Object, e As System.EventArgs) Handles tmrFadeOut.Tick

        Dim hasError As Boolean = False

        If Not myAudio Is Nothing Then
            Dim FADE_INCREMENT As Double = 0.05

            Dim v As Double = myAudio.Volume
            ' Below one step the fade is done and StopMedia closes the player; a failed volume set
            ' ends the fade the same way.
            If v >= FADE_INCREMENT Then
                v = v - FADE_INCREMENT
                Try
                    myAudio.Volume = v
                Catch ex As Exception

                    hasError = True
                End Try


                If hasError Then
                    tmrFadeOut.Stop()
                    StopMedia()
                End If
            Else
                tmrFadeOut.Stop()
                StopMedia()

            End If
        Else
            ' No player, so there is nothing to fade.
            tmrFadeOut.Stop()
            msAudioState = myMediaState.NotSet

        End If
    End Sub

    ''' <summary>
    ''' Values kept in msAudioState. Loaded means Open was called; the player reports readiness
    ''' later through MediaOpened.
    ''' </summary>
    Public Enum myMediaState
        NotSet = 0
        Stopped = 1
        Paused = 2
        Playing = 3
        Loaded = 4
    End Enum

    Public Delegate Sub setVolume(ByVal dVol As Double)
End Class
