' Handles the transport buttons for two clip layers, background and foreground, on the display
' that _3DIndex selects, plus logging of clip play time to a database. Each button handler passes
' its request to frmUI.mvp for its own layer and then resets labels, panel images and button
' glyphs. Every action first returns if Locked is set, and checks aborting() before each player
' call, so a shutdown can stop a sequence partway through. A clsPlaylist per layer holds playlist
' state; its RunningPlaylistMode flag decides whether stop, pause and play also drive that layer's
' playlist timer. Database writes go through a pair of background workers that check their
' arguments, call db_AddRecord and report an "OK:" or "ERROR:" string to one shared completion
' handler that logs the errors.
Imports System.Drawing.Text
Imports LaunchPad
Imports Launchpad.Display_Settings
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports System.Collections.Concurrent

Partial Public Class uc_PlayCntrl
    Inherits UserControl


#Region "VARS"


    ''' <summary>
    ''' Holds the settings and run state of one layer's playlist. StopBGV and StopFGV read
    ''' RunningPlaylistMode and clear it, and the pause and play methods use it to decide whether to
    ''' touch the playlist timer.
    ''' </summary>
    Private Class clsPlaylist
        ''' <summary>
        ''' Path of the file the playlist was loaded from; it starts as an empty string, not
        ''' Nothing.
        ''' </summary>
        Private myPLPath As String = "" 'Source FILE
        ''' <summary>
        ''' Index of the current entry in PlaylistItems.
        ''' </summary>
        Private myCurrentPLItem As Integer
        Private myPLCancel As Boolean
        Private myRunningPL As Boolean
        Private myPLLoop As Boolean
        Private myFade As Boolean
        ''' <summary>
        ''' Audio is rendered by default until a caller turns it off.
        ''' </summary>
        Private bPLRenderAudio As Boolean = True
        ''' <summary>
        ''' New playlists stretch clips unless another resize option is set.
        ''' </summary>
        Private bPLResize As _ResizeOptions = _ResizeOptions._Stretch
        ''' <summary>
        ''' Timing starts as Independant, so the playlist runs on its own clock unless a caller
        ''' changes it.
        ''' </summary>
        Private myTimingRole As clsPlayFile2XML.PlaylistTimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant
        ''' <summary>
        ''' Starts at -1 and is only changed through TimingSrcChannel.
        ''' </summary>
        Private TimeSRC As Integer = -1

        ''' <summary>
        ''' Entries of the playlist. The stop methods set this to Nothing while a playlist is
        ''' running, so code that reads it must allow for a null array.
        ''' </summary>
        Public PlaylistItems() As clsPlayFile2XML.PlayListItem

        Public Property PlayListSRCPath As String
            Get
                Return myPLPath
            End Get
            Set(value As String)
                myPLPath = value
            End Set
        End Property

        Public Property CurrentPlayListItem As Integer
            Get
                Return myCurrentPLItem
            End Get
            Set(value As Integer)
                myCurrentPLItem = value
            End Set
        End Property

        Public Property PlayList_Cancel As Boolean
            Get
                Return myPLCancel
            End Get
            Set(value As Boolean)
                myPLCancel = value
            End Set
        End Property

        Public Property RunningPlaylistMode As Boolean
            Get
                Return myRunningPL
            End Get
            Set(value As Boolean)
                myRunningPL = value
            End Set
        End Property

        Public Property LoopPlaylist As Boolean
            Get
                Return myPLLoop
            End Get
            Set(value As Boolean)
                myPLLoop = value
            End Set
        End Property

        Public Property FadeTransition As Boolean
            Get
                Return myFade
            End Get
            Set(value As Boolean)
                myFade = value
            End Set
        End Property

        Public Property PlaylistRenderAudio() As Boolean
            Get
                Return bPLRenderAudio
            End Get
            Set(value As Boolean)
                bPLRenderAudio = value
            End Set
        End Property
        Public Property PlaylistResizeMethod() As _ResizeOptions
            Get
                Return bPLResize
            End Get
            Set(value As _ResizeOptions)
                bPLResize = value
            End Set
        End Property

        Public Property TimingRole() As clsPlayFile2XML.PlaylistTimingRole
            Get
                Return myTimingRole
            End Get
            Set(value As clsPlayFile2XML.PlaylistTimingRole)
                myTimingRole = value
            End Set
        End Property

        Public Property TimingSrcChannel() As Integer
            Get
                Return TimeSRC
            End Get
            Set(value As Integer)
                TimeSRC = value
            End Set
        End Property


    End Class

    Friend NotInheritable Partial Class bm
        Public mc As ConcurrentBag(Of Integer)
    End Class

#End Region

#Region "BUTTONS Activation"
    'LOOP
    Private Sub lblLoop_Click(sender As Object, e As EventArgs) Handles lblLoopBV.Click
        ' Checked before Locked, so a shutdown ends the click even when the controls are unlocked.
        If aborting() Then Return
        If Locked Then Return
        ' The -255 start value is what the check below tests for; the toggle runs only when
        ' getClipNumLoops returns something else.
        Dim TmpLoopCount As Integer = -255

        TmpLoopCount = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)
        If TmpLoopCount <> -255 Then 'THIS IS AN ERROR

            ' Switches between two loop counts: a count of 0 is set to 1, and any other count (for
            ' example 3) is set to 0. A failed set is logged and the click ends.
            If TmpLoopCount = 0 Then
                If aborting() Then Return
                If frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer, 1) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops=0 FAILED", True)
                    Return
                End If
            Else
                If aborting() Then Return
                If frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer, 0) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops<>0 FAILED", True)
                    Return
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same loop toggle as lblLoop_Click but for the foreground clip layer; here Locked is tested
    ''' before aborting().
    ''' </summary>
    Private Sub lblLoopNBV_Click(sender As Object, e As EventArgs) Handles lblLoopNBV.Click
        If Locked Then Return
        Dim TmpLoopCount As Integer = -255
        If aborting() Then Return
        TmpLoopCount = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)
        If TmpLoopCount <> -255 Then 'THIS IS AN ERROR

            If TmpLoopCount = 0 Then
                If aborting() Then Return
                If frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer, 1) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops=0 FAILED", True)
                    Return
                End If
            Else
                If aborting() Then Return
                If frmUI.mvp.setClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer, 0) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops<>0 FAILED", True)
                    Return
                End If
            End If
        End If
    End Sub

    'STOP
    Private Sub cLblMBtn_StopBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_StopBV.MouseUp_Custom
        ' Only a MouseUp that reports the Stop button type stops the layer; other button types on
        ' this control are ignored.
        If ButtonType = cLblMediaButton.MediaButtonType.StopButton Then StopBGV()
    End Sub

    ''' <summary>
    ''' Stops the background layer, either at once or by fading to an empty frame, and then resets
    ''' its UI. Passing bNoFade as True forces the immediate stop.
    ''' </summary>
    Public Sub StopBGV(Optional bNoFade As Boolean = False)
        If Locked Then Return
        ' The Stop button stays disabled for the whole sequence and is only enabled again at the
        ' end. If aborting() returns early, the button is left disabled.
        cLblMBtn_StopBV.Enabled = False
        lblClipPositionBV.Text = ""
        lblClipNameBV.Text = ""
        ' A running playlist is ended before the clip so that its timer cannot start the next
        ' entry after the stop.
        If BGVPlaylist IsNot Nothing Then
            If BGVPlaylist.RunningPlaylistMode Then
                tmr_BG_ClipPlaylist.Stop()
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing
            End If
        End If
        If aborting() Then Return
        ' The state of the next clip slot is read here, because a slot that is still Initializing
        ' can't be crossfaded and takes the immediate path.
        Dim playerstate As _PlayerState = CType(frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.BG_ClipLayer), _PlayerState)
        ' Takes the immediate path when the stop method is Cut, when chroma is enabled on this
        ' display, when bNoFade is set, or when the next clip is Initializing. Every other case
        ' fades.
        If ((_BGStop2Level = StopClipMethod.Cut Or Displays(_3DIndex).EnableChroma) Or bNoFade) Or playerstate = _PlayerState.Initializing Then

            'STOP Calls CLOSE 
            If aborting() Then Return
            ' The stop is sent before the close. A failed stop is logged and the close is still
            ' tried.
            If frmUI.mvp.stopClip(_3DIndex, _3DLayers.BG_ClipLayer) = False Then
                LOG.AddMSG("ucPlayCntrl->StopBGV stopClip FAILED", True)
            End If
            If aborting() Then Return
            If frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_ClipLayer) = False Then
                LOG.AddMSG("ucPlayCntrl->StopBGV stopClip FAILED", True)
            End If
        Else
            If aborting() Then Return
            ' Fade path: the next clip slot is given a tile-fit resize and a 0.25 crossfade, and
            ' then a bitmap with a zero handle is loaded, so the layer fades to that frame instead
            ' of cutting.
            If frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.BG_ClipLayer, _ResizeOptions._TileBestFit, 0) = False Then
                LOG.AddMSG("ucPlayCntrl->StopBGV setNextClipResizeOption FAILED", True)
            End If
            If aborting() Then Return
            If frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_ClipLayer, "Crossfade", 0.25) = False Then
                LOG.AddMSG("ucPlayCntrl->StopBGV setNextClipResizeOption FAILED", True)
            End If
            If aborting() Then Return
            If frmUI.mvp.setBitmap(_3DIndex, _3DLayers.BG_ClipLayer, IntPtr.Zero.ToInt64) = False Then
                LOG.AddMSG("ucPlayCntrl->StopBGV setNextClipResizeOption FAILED", True)

            End If
        End If

        ' Puts the tiled transparent pattern back into the preview panel.
        pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' The old image is kept so it can be disposed only after the panel has a new one, which
        ' keeps the panel from ever holding a disposed image.
        Dim oldBVImage As Image = pnl_BVprogram.BackgroundImage
        Using bmpTransparentBG As Image = My.Resources.TransparentBG
            ' A clone is assigned because the resource image is disposed when the Using block
            ' ends.
            pnl_BVprogram.BackgroundImage = bmpTransparentBG.Clone
        End Using
        If oldBVImage IsNot Nothing Then oldBVImage.Dispose()
        ' Clearing the source path keeps the panel from reporting the stopped clip as its image
        ' source.
        pnl_BVprogram.BackgroundImageSRC = ""
        pnl_BVprogram.Update()

        ' The labels were already cleared at the start; they are cleared again through the
        ' thread-safe setter after the player calls.
        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        SetLabelText_ThreadSafe(lblClipNameBV, "")
        lblLoopBV.Image = Nothing 'Just to make sure
        ' With both button types set to None, neither button offers play, pause or stop until a
        ' new clip sets them.
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_StopBV.Enabled = True
        Exit Sub

    End Sub

    ''' <summary>
    ''' Same filter as the background Stop handler: only a Stop button type stops the foreground
    ''' layer.
    ''' </summary>
    Private Sub cLblMBtn_StopNBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_StopNBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.StopButton Then StopFGV()
    End Sub

    ''' <summary>
    ''' Foreground version of StopBGV with the same choice between stopping at once and fading. The
    ''' panel image is replaced without first keeping the old one.
    ''' </summary>
    Public Sub StopFGV(Optional bNoFade As Boolean = False)
        If Locked Then Return
        cLblMBtn_StopNBV.Enabled = False
        lblClipPositionNBV.Text = ""
        lblClipNameNBV.Text = ""
        If FGVPlaylist IsNot Nothing Then
            If FGVPlaylist.RunningPlaylistMode Then
                FGVPlaylist.RunningPlaylistMode = False
                tmr_FG_ClipPlaylist.Stop()
                FGVPlaylist.PlaylistItems = Nothing
            End If
        End If
        If aborting() Then Return
        Dim playerstate As _PlayerState = CType(frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.FG_ClipLayer), _PlayerState)

        ' The same four conditions as StopBGV decide between the immediate stop and the crossfade
        ' to an empty frame.
        If (_FGStop2Level = StopClipMethod.Cut Or Displays(_3DIndex).EnableChroma Or bNoFade) Or playerstate = _PlayerState.Initializing Then
            If aborting() Then Return
            If frmUI.mvp.stopClip(_3DIndex, _3DLayers.FG_ClipLayer) = False Then
                LOG.AddMSG("ucPlayCntrl->StopFGV stopClip FAILED", True)
            End If
            If aborting() Then Return
            If frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_ClipLayer) = False Then
                LOG.AddMSG("ucPlayCntrl->StopFGV closeClip FAILED", True)
            End If
        Else
            If aborting() Then Return
            If frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.FG_ClipLayer, _ResizeOptions._TileBestFit, 0) = False Then
                LOG.AddMSG("ucPlayCntrl->StopFGV setNextClipResizeOption FAILED", True)
            End If
            If aborting() Then Return
            If frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.FG_ClipLayer, "Crossfade", 0.25) = False Then
                LOG.AddMSG("ucPlayCntrl->StopFGV setNextClipTransition FAILED", True)
            End If
            If aborting() Then Return
            If frmUI.mvp.setBitmap(_3DIndex, _3DLayers.FG_ClipLayer, IntPtr.Zero.ToInt64) = False Then
                LOG.AddMSG("ucPlayCntrl->StopFGV setBitmap FAILED", True)
            End If
        End If


        pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' Clones the transparent background resource directly into the panel.
        pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
        pnl_NBVprogram.BackgroundImageSRC = ""
        pnl_NBVprogram.Update()

        SetLabelText_ThreadSafe(lblClipPositionNBV, "")
        SetLabelText_ThreadSafe(lblClipNameNBV, "")
        lblLoopNBV.Image = Nothing 'Just to make sure
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_StopNBV.Enabled = True
        Exit Sub
    End Sub

    'PLAY/PAUSE
    Private Sub cLblMBtn_PlayPauseBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_PlayPauseBV.MouseUp_Custom
        ' The button type passed in is the action the button was showing: Pause pauses, Play
        ' plays, and any other type does nothing.
        If ButtonType = cLblMediaButton.MediaButtonType.PauseButton Then
            PauseBGV()
        ElseIf ButtonType = cLblMediaButton.MediaButtonType.PlayButton Then
            PlayBGV()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the background clip between playing and paused, based on the state the player
    ''' reports, and flips the button glyph to show the opposite action.
    ''' </summary>
    Public Sub PauseBGV()
        If Locked Then Return
        ' The state is read before any change, so the branch below depends on what the player
        ' reported at the moment of the click.
        Dim playerstate As _PlayerState = CType(frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.BG_ClipLayer), _PlayerState)

        ' When a playlist is running, its timer is toggled in step with the clip, so the playlist
        ' clock stops while paused and starts again on resume.
        If BGVPlaylist.RunningPlaylistMode Then
            'PAUSE 'Start or Stop playlist timer
            If tmr_BG_ClipPlaylist.Enabled = True Then
                tmr_BG_ClipPlaylist.Stop()
            Else
                tmr_BG_ClipPlaylist.Start()
            End If
        End If

        If aborting() Then Return
        ' A Paused clip is resumed and the button then shows Pause. Any other state, such as
        ' playing, is paused and the button then shows Play.
        If playerstate = _PlayerState.Paused Then 'PAUSED = 2
            If frmUI.mvp.playClip(_3DIndex, _3DLayers.BG_ClipLayer) = False Then LOG.AddMSG("ucPlayCntrl->PauseBGV->playClip Returned FALSE ", True)
            cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        Else
            If frmUI.mvp.pauseClip(_3DIndex, _3DLayers.BG_ClipLayer) = False Then LOG.AddMSG("ucPlayCntrl->PauseBGV->pauseClip Returned FALSE ", True)
            cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        End If
    End Sub

    Private Sub cLblMBtn_PlayPauseNBV_MouseUp_Custom(ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_PlayPauseNBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.PauseButton Then
            PauseFGV()
        ElseIf ButtonType = cLblMediaButton.MediaButtonType.PlayButton Then
            PlayFGV()
        End If
    End Sub

    ''' <summary>
    ''' Foreground version of PauseBGV. The playlist timer is only toggled when a foreground
    ''' playlist exists and is running.
    ''' </summary>
    Public Sub PauseFGV()
        If Locked Then Return
        Dim playerstate As _PlayerState = CType(frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_ClipLayer), _PlayerState)

        If FGVPlaylist IsNot Nothing Then
            If FGVPlaylist.RunningPlaylistMode Then
                'PAUSE 'Start or Stop playlist timer
                If tmr_FG_ClipPlaylist.Enabled = True Then
                    tmr_FG_ClipPlaylist.Stop()
                Else
                    tmr_FG_ClipPlaylist.Start()
                End If
            End If
        End If

        If aborting() Then Return
        ' Resumes when the player reports Paused; otherwise pauses. The glyph is set to the action
        ' that the next click will perform.
        If playerstate = _PlayerState.Paused Then
            If frmUI.mvp.playClip(_3DIndex, _3DLayers.FG_ClipLayer) = False Then LOG.AddMSG("ucPlayCntrl->PauseFGV->playClip Returned FALSE", True)
            cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        Else
            If frmUI.mvp.pauseClip(_3DIndex, _3DLayers.FG_ClipLayer) = False Then LOG.AddMSG("ucPlayCntrl->PauseFGV->pauseClip Returned FALSE", True)
            cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        End If
    End Sub

    ''' <summary>
    ''' Mouse handler that starts the background clip through PlayBGV.
    ''' </summary>
    Private Sub cLblMBtn_PlayBV_MouseUp(sender As Object, e As MouseEventArgs)
        PlayBGV()
    End Sub

    ''' <summary>
    ''' Starts or resumes the background clip. A running playlist's timer is started too, so the
    ''' playlist moves forward again.
    ''' </summary>
    Private Sub PlayBGV()
        If Locked Then Return
        If BGVPlaylist IsNot Nothing Then
            If BGVPlaylist.RunningPlaylistMode Then
                'Start playlist timer
                tmr_BG_ClipPlaylist.Start()
            End If
        End If

        If aborting() Then Return
        If frmUI.mvp.playClip(_3DIndex, _3DLayers.BG_ClipLayer) = False Then LOG.AddMSG("ucPlayCntrl->PlayBGV->playClip Returned FALSE", True)
        ' The glyph is set to Pause even when playClip fails; the failure only shows up in the
        ' log.
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
    End Sub

    Private Sub cLblMBtn_PlayNBV_MouseUp(sender As Object, e As MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Foreground version of PlayBGV: starts the playlist timer if a playlist is running, then
    ''' plays the clip and shows the Pause glyph.
    ''' </summary>
    Private Sub PlayFGV()
        If Locked Then Return
        If FGVPlaylist IsNot Nothing Then
            If FGVPlaylist.RunningPlaylistMode Then
                'Start playlist timer
                tmr_FG_ClipPlaylist.Start()
            End If
        End If

        If aborting() Then Return
        If frmUI.mvp.playClip(_3DIndex, _3DLayers.FG_ClipLayer) = False Then LOG.AddMSG("ucPlayCntrl->PlayFGV->playClip Returned FALSE", True)
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

    End Sub
#End Region

#Region "Misc Buttons"
    Private Sub ClearQueueToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Empties the queued source path. Code that reads QueuedSrcPath must treat an empty string
        ' as no queued clip.
        QueuedSrcPath = ""
    End Sub

#End Region

#Region "POP DB Support Code"


    'OLD METHOD
    Private Class ElementRenderInfo
        ''' <summary>
        ''' Pairs a graphics element with its resolved text and a flag saying whether it still has
        ''' to be drawn.
        ''' </summary>
        Public Element As clsGFXElement
        Public ResolvedText As String
        Public NeedsRender As Boolean
    End Class

    ''' <summary>
    ''' Entry point for database setup; at present it only runs the POP setup.
    ''' </summary>
    Public Sub InitializeDB()
        'Call each type of known DB function
        'For now there is just one but if more are added they may have their own Init functions both called here
        InitPOP_DB()
    End Sub
    'PLAY-OUT Pop Analytics Reporting
    Public Sub InitPOP_DB()

        ' Sets up the POP database: creates it if missing, opens a connection and makes sure a
        ' table exists for the current event name. Any failure is logged and the method returns.
        LOG.AddMSG("uc_PlayCntrl->Inititialize POP_DB", False)

        If aborting() Then Exit Sub
        If myDB Is Nothing Then
            LOG.AddMSG("ucPlayCntrl->InitPOP_DB myDB is NULL", True)
            Exit Sub
        End If
        ' The database is created only when DoesDBExist reports it missing. If creation fails, no
        ' connection is tried.
        If myDB.DoesDBExist Then
        Else
            If myDB.CreateDB = False Then
                LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create default DB failed", True)
                Exit Sub
            End If
        End If

        ' The connection string is assigned after the existence check and before TestConnection. A
        ' failed test ends setup before any table work.
        myDB.ConnectionString = "User id=root;database=launchpad;server=127.0.0.1;password=YOUR_DB_PASSWORD;Pooling=true;Min Pool Size=1;Max Pool Size=100;Connection Lifetime=300"
        If myDB.TestConnection() = False Then
            LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Connection to DataBase Failed", True)
            Exit Sub 'THIS WILL FORCE ABORT
        End If

        'Make sure global settings do not have an invalid event-name
        If glob_ProgramSettings IsNot Nothing Then
            ' A blank or whitespace event name is replaced with "default_event", so a table name
            ' is always available below.
            If glob_ProgramSettings.POP_DB_EventName.Trim() = "" Then
                glob_ProgramSettings.POP_DB_EventName = "default_event"
            End If
            If (glob_ProgramSettings.POP_DB_EventName.Trim() <> "") Then
                ' The event name is passed through CleanString4Paths and trimmed, and the cleaned
                ' value is written back to the global settings. db_AddRecord uses that stored
                ' value later.
                glob_ProgramSettings.POP_DB_EventName = CleanString4Paths(glob_ProgramSettings.POP_DB_EventName.Trim()).Trim()
                ' A table is created only when none exists under the cleaned event name.
                If myDB.DoesTableExist(glob_ProgramSettings.POP_DB_EventName) = False Then
                    LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create Table " & glob_ProgramSettings.POP_DB_EventName, False)
                    If aborting() Then Exit Sub
                    myDB.TableMGMNT(glob_ProgramSettings.POP_DB_EventName, True, False)
                End If
            End If
        End If

    End Sub
#Region "DB - POP"
    ''' <summary>
    ''' Matches db_AddRecord, so the worker threads can call it through a delegate.
    ''' </summary>
    Private Delegate Sub db_AddRecord_del(ClipName As String, PlayDuration As Double)

    ''' <summary>
    ''' Writes one play record for the current event and display. Durations must lie from 0 up to
    ''' but not including 32000, and the clip name can't be blank.
    ''' </summary>
    Private Sub db_AddRecord(ClipName As String, PlayDuration As Double)
        If PlayDuration < 0 Or PlayDuration >= 32000 Or ClipName.Trim = "" Then
            LOG.AddMSG("uc_PlayCntrl->db_AddRecord Duration or Clip Name was invalid. Duration was (" & PlayDuration.ToString & ") ClipName was (" & ClipName.ToString & ")", True)
            Exit Sub
        End If

        ' Only the file name is kept. For "C:\clips\intro.mp4" the last backslash is at index 8,
        ' so the substring from index 9, 10 characters long, gives "intro.mp4", which is then
        ' cleaned. A name with no backslash is used as given.
        If ClipName.Contains("\") Then
            Dim SlashPos As Integer = ClipName.LastIndexOf("\")
            ClipName = (ClipName.Substring((SlashPos + 1), (ClipName.Length - SlashPos - 1)))
            ClipName = CleanString4Paths(ClipName)
        End If
        If myDB IsNot Nothing Then
            ' The record is written only while the database reports Working; otherwise it is
            ' dropped without a log entry.
            If myDB.Working Then
                myDB.AddRecord(glob_ProgramSettings.POP_DB_EventName, my_Display_Name, ClipName, PlayDuration)
            End If
        End If
    End Sub
    Private Function isFrmUiOk() As Boolean
        ' Returns True when the main form is missing, disposed or aborting, and False only when it
        ' is present and running.
        If My.Forms.m_frmUI Is Nothing Then Return True
        If frmUI.IsDisposed Then Return True
        If frmUI.aborting Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Runs on a background thread. Expects an Object array of exactly two items: the clip source
    ''' path as a String and the play duration as a Double. Each failed check puts an "ERROR:"
    ''' message in e.Result for the completion handler.
    ''' </summary>
    Private Sub db_BG_bgWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles db_BG_bgWorker.DoWork
        If e Is Nothing Then Exit Sub
        If e.Argument Is Nothing Then Exit Sub

        Dim Args() As Object = Nothing
        Try
            ' A failed cast leaves Args as Nothing, which the next check reports.
            Args = CType(e.Argument, Object())
        Catch ex As Exception

        End Try
        If Args Is Nothing Then
            ' e.Cancel stays False on every path, so the completion handler always gets e.Result
            ' and never a cancelled state.
            e.Cancel = False
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were passed NULL"
            Exit Sub
        End If
        If Args.Length <> 2 Then
            e.Cancel = False
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length = 2"
            Exit Sub
        End If
        If Args(0) Is Nothing OrElse Args(1) Is Nothing Then
            e.Cancel = False
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING"
            Exit Sub
        End If

        Dim ClipSRC As String = "" 'Arg0
        Dim Arg_Dur As Double 'Arg1
        ' Skip_This carries a failed conversion past the later steps, so only the first failure's
        ' message is kept in e.Result.
        Dim Skip_This As Boolean = False
        Try
            ClipSRC = CType(Args(0), String)
        Catch ex As Exception
            e.Cancel = False
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING"
            Skip_This = True
        End Try
        If Not Skip_This Then
            Arg_Dur = 0
            Try
                Arg_Dur = CType(Args(1), Double)
            Catch ex As Exception
                e.Cancel = False
                e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length"
                Skip_This = True
            End Try
            If Not Skip_This Then

                ' A zero duration is rejected here even though db_AddRecord would accept it. For
                ' example, a duration of 0 gives the ERROR result and no record.
                If ClipSRC <> "" And Arg_Dur > 0 Then
                    'DO IT 
                    Dim ADR As New db_AddRecord_del(AddressOf db_AddRecord)

                    ' Invoke runs db_AddRecord at once on this worker thread, so the record is
                    ' written before the OK result is set.
                    ADR.Invoke(ClipSRC, Arg_Dur)
                    e.Cancel = False
                    ' The OK message includes _3DIndex so the result shows which display it came
                    ' from.
                    e.Result = "OK:ucPlayCntrl->db_BG_bgWorker COMPLETE for " & _3DIndex.ToString
                Else
                    e.Cancel = False
                    e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Foreground twin of db_BG_bgWorker_DoWork, with the same argument rules and the same OK/ERROR
    ''' result strings.
    ''' </summary>
    Private Sub db_FG_bgWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles db_FG_bgWorker.DoWork
        If e Is Nothing Then Exit Sub
        If e.Argument Is Nothing Then Exit Sub

        Dim Args() As Object = Nothing
        Try
            Args = CType(e.Argument, Object())
        Catch ex As Exception

        End Try
        If Args Is Nothing Then
            e.Cancel = False
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS() were passed NULL"
            Exit Sub
        End If
        If Args.Length <> 2 Then
            e.Cancel = False
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS() were not length = 2"
            Exit Sub
        End If
        If Args(0) Is Nothing OrElse Args(1) Is Nothing Then
            e.Cancel = False
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING"
            Exit Sub
        End If

        Dim ClipSRC As String = "" 'Arg0
        Dim Arg_Dur As Double 'Arg1
        Dim Skip_This As Boolean = False
        Try
            ClipSRC = CType(Args(0), String)
        Catch ex As Exception
            e.Cancel = False
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING"
            Skip_This = True
        End Try
        If Not Skip_This Then
            Arg_Dur = 0
            Try
                Arg_Dur = CType(Args(1), Double)
            Catch ex As Exception
                e.Cancel = False
                e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to DBL"
                Skip_This = True
            End Try
            If Not Skip_This Then

                ' A non-empty path and a positive duration are both needed before a record is
                ' written.
                If ClipSRC <> "" And Arg_Dur > 0 Then
                    'DO IT 
                    Dim ADR As New db_AddRecord_del(AddressOf db_AddRecord)

                    ADR.Invoke(ClipSRC, Arg_Dur)
                    e.Cancel = False
                    e.Result = "OK:ucPlayCntrl->db_FG_bgworker COMPLETE for " & _3DIndex.ToString
                Else
                    e.Cancel = False
                    e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by both workers. Splits the result on ':' and logs the text after "ERROR" as an
    ''' error. A message with no colon, or with more than one, splits into something other than two
    ''' parts and is dropped, so result messages must contain exactly one colon.
    ''' </summary>
    Private Sub db_bgWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles db_FG_bgWorker.RunWorkerCompleted, db_BG_bgWorker.RunWorkerCompleted
        If e Is Nothing Then Exit Sub
        If e.Result Is Nothing Then Exit Sub
        Dim Args As String = Nothing
        Try
            ' TryCast gives Nothing for a non-string result, which the next line treats as nothing
            ' to report.
            Args = TryCast(e.Result, String)
        Catch ex As Exception

        End Try
        If Args Is Nothing Then Exit Sub
        If Args.Contains(":") = False Then Exit Sub
        Dim split() As String = Args.Split(CType(":", Char))
        If split Is Nothing Then Exit Sub
        If split.Length <> 2 Then Exit Sub
        ' Only ERROR results are logged; OK results are dropped here.
        If split(0) = "ERROR" Then LOG.AddMSG(split(1), True)
    End Sub


#End Region

#End Region

#Region "Locking CNTRLS"
    ''' <summary>
    ''' Flips Locked. While it is set, the loop, stop, pause and play methods return without doing
    ''' anything.
    ''' </summary>
    Private Sub picLock_Click(sender As Object, e As EventArgs) Handles picLock.Click
        If Locked Then
            Locked = False
        Else
            Locked = True
        End If
    End Sub


#End Region

#Region "ClipName & Time UI"
    Private Sub lblClipPositionBV_Click(sender As Object, e As EventArgs) Handles lblClipPositionBV.Click

    End Sub


#End Region

#Region "Delayers"
    ''' <summary>
    ''' The tick turns its own timer off, so it fires once each time the timer is enabled and does
    ''' nothing else here.
    ''' </summary>
    Private Sub tmrDraw_FGOverlay_Tick(sender As Object, e As EventArgs) Handles tmrDraw_FGOverlay.Tick
        tmrDraw_FGOverlay.Enabled = False
    End Sub

    ''' <summary>
    ''' One-shot like the overlay timers: the first tick disables the timer.
    ''' </summary>
    Private Sub tmrTOD_Date_VBLs_Tick(sender As Object, e As EventArgs) Handles tmrTOD_Date_VBLs.Tick
        tmrTOD_Date_VBLs.Enabled = False
    End Sub

    ''' <summary>
    ''' The tick disables the timer, so each start gives a single tick.
    ''' </summary>
    Private Sub tmrDraw_BGOverlay_Tick(sender As Object, e As EventArgs) Handles tmrDraw_BGOverlay.Tick
        tmrDraw_BGOverlay.Enabled = False
    End Sub


#End Region

End Class
