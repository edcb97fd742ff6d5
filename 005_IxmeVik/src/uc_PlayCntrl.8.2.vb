' Drives one display, chosen by _3DIndex, through frmUI.mvp. It hides the background bug layer,
' stops, pauses and resumes the background (BV) and foreground (NBV) clip layers, and logs played
' clips to a database. Each action checks Locked first and then re-checks frmUI.aborting before
' nearly every player call, so a shutdown in progress halts the sequence between steps. Each clip
' layer's playlist flag and timer are kept in step with the play, pause and stop actions. Play
' records go through two BackgroundWorkers whose DoWork handlers validate a {clip name, duration}
' array and call db_AddRecord, while one shared completion handler logs failures.
Option Explicit On

Imports System.Threading
Imports System.ComponentModel

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Fades the BG_Bug layer to an empty frame, then frees the current template's bitmaps, closes
    ''' the intro clip and stops the bug playlist. It returns early when locked, aborting, with no
    ''' clip on the layer, or with no template or element array. With an empty element array it
    ''' skips the fade and the freeing, but still closes the intro clip and the playlist.
    ''' </summary>
    Sub Hide_BGBug(Optional bByPassResizeWindow As Boolean = False)
        ''NOTE:: Bug Screen does not have resize
        If Locked = True Then Exit Sub
        If glob_Debug = True Then LOG.AddMSG("[DEBUG] Index:" & _3DIndex.ToString & " uc_PlayCntrl->HideBug->frmui.mvp.getClipFileName", False)
        If frmUI.aborting = True Then Exit Sub
        If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_Bug) = "" Then Exit Sub
        If _BackgroundGfxTemplate Is Nothing = True Then Exit Sub
        If _BackgroundGfxTemplate.GfxElements Is Nothing = True Then Exit Sub
        If _BackgroundGfxTemplate.GfxElements.Length > 0 Then

            ' Cleared through the thread-safe helper before the transition is queued, so the stop
            ' button shows no text while the fade runs.
            SetLabelText_ThreadSafe(cLblMBtn_Stop_BGBug, "")

            'Run a blank Template in

            If sLastUsedBGBugTransition.Trim = "" Then sLastUsedBGBugTransition = "Crossfade"

            If frmUI.aborting = True Then Exit Sub

            ' The queued transition is the last one used on this layer, defaulting to Crossfade
            ' when blank, with a length of 0.25 and an InCubic easing curve.
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_Bug, sLastUsedBGBugTransition, 0.25)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.BG_Bug, "InCubic", 0, 0, 0)

            Dim sErr As Boolean = False
            Try

                If frmUI.aborting = True Then Exit Sub
                ' A zero pointer as the next bitmap brings an empty frame in through the queued
                ' transition. When this returns False or throws, sErr ends the method before any
                ' template bitmap is disposed, so a failed blank leaves the template untouched.
                If frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BG_Bug, IntPtr.Zero.ToInt64) = False Then
                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                    sErr = True
                End If

            Catch ex As Exception
                sErr = True
                If Not ex.Message Is Nothing Then
                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("usPlayCntrl->Hide_FGBug setBMP Failed", True)
                End If
            End Try
            If sErr = True Then Exit Sub

            'remove the Bug
            Dim i As Integer = 0
            ' Each non-Nothing element has its scaled bitmap disposed and set to Nothing, and
            ' animated GIF elements also lose their vertical PNG film strip. Memory is released
            ' now rather than at collection, and later code finds Nothing instead of a disposed
            ' image.
            For i = 0 To _BackgroundGfxTemplate.GfxElements.Length - 1
                If _BackgroundGfxTemplate.GfxElements(i) Is Nothing = False Then
                    If _BackgroundGfxTemplate.GfxElements(i).ScaledBMP Is Nothing = False Then
                        _BackgroundGfxTemplate.GfxElements(i).ScaledBMP.Dispose()
                        _BackgroundGfxTemplate.GfxElements(i).ScaledBMP = Nothing
                    End If

                    If _BackgroundGfxTemplate.GfxElements(i).GraphicObjType = clsGFXElement.ObjTypes.Animated_GIF Then
                        If Not _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior Is Nothing Then
                            If Not _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                If Not _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip Is Nothing Then
                                    _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                                    _BackgroundGfxTemplate.GfxElements(i).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                                End If
                            End If
                        End If
                    End If

                End If
            Next
            ' With GfxElements set to Nothing, a second call returns at the Nothing check near the
            ' top instead of blanking the layer again.
            _BackgroundGfxTemplate.GfxElements = Nothing
        End If

        If frmUI.aborting = True Then Exit Sub

        'now close all clips
        If frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_BugIntro).Trim <> "" Then
            ' Blocks the calling thread for half a second before the intro clip is closed.
            System.Threading.Thread.Sleep(500)
            frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_BugIntro)
        End If

        ' Clearing the flag, stopping the timer and dropping the items together leaves the bug
        ' playlist with nothing to advance.
        If BG_BugPlaylist.RunningPlaylistMode = True Then
            BG_BugPlaylist.RunningPlaylistMode = False
            tmr_BG_BugPlaylist.Stop()
            BG_BugPlaylist.PlaylistItems = Nothing
        End If

        ' These lines set the control directly, not through the thread-safe helper, so they assume
        ' the caller is on the control's thread.
        cLblMBtn_Stop_BGBug.Text = ""
        cLblMBtn_Stop_BGBug.ButtonType = cLblMediaButton.MediaButtonType.None

    End Sub

    ''' <summary>
    ''' Toggles looping on the BG clip layer. -255 marks a failed read, and then nothing changes. A
    ''' count of 0 becomes 1, and any other count becomes 0, so 3 also becomes 0.
    ''' </summary>
    Private Sub lblLoop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLoopBV.Click
        If frmUI.aborting = True Then Exit Sub
        If Locked = True Then Exit Sub
        Dim tmp As Integer = -255
        tmp = frmUI.mvp.getClipNumLoops(Me._3DIndex, _3DLayers.BG_ClipLayer)
        If tmp <> -255 Then
            If tmp = 0 Then
                If frmUI.aborting = True Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.BG_ClipLayer, 1) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops=0 FAILED", True)
                End If
            Else
                If frmUI.aborting = True Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.BG_ClipLayer, 0) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopBV(Click) setLoops<>0 FAILED", True)
                End If
            End If
        Else
            ''fail
        End If

    End Sub

    ''' <summary>
    ''' Same toggle as lblLoop_Click, applied to the FG clip layer.
    ''' </summary>
    Private Sub lblLoopNBV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLoopNBV.Click
        If Locked = True Then Exit Sub

        Dim tmp As Integer = -255
        If frmUI.aborting = True Then Exit Sub
        tmp = frmUI.mvp.getClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer)
        If tmp <> -255 Then
            If tmp = 0 Then
                If frmUI.aborting = True Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer, 1) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops=0 FAILED", True)
                End If
            Else
                If frmUI.aborting = True Then Exit Sub
                If frmUI.mvp.setClipNumLoops(Me._3DIndex, _3DLayers.FG_ClipLayer, 0) = False Then
                    LOG.AddMSG("ucPlayCntrl->lblLoopNBV(Click) setLoops<>0 FAILED", True)
                End If
            End If
        Else
            ''fail
        End If
    End Sub

    ''' <summary>
    ''' Acts only while the button shows StopButton. After a stop sets the type to None, further
    ''' clicks do nothing.
    ''' </summary>
    Private Sub cLblMBtn_StopBV_MouseUp_Custom(ByVal ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_StopBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.StopButton Then StopBGV()
    End Sub

    ''' <summary>
    ''' Stops the BG clip layer, either by a hard cut or by crossfading to an empty frame. It then
    ''' resets the preview panel, labels and buttons. The stop button stays disabled while the
    ''' method runs.
    ''' </summary>
    Sub StopBGV(Optional ByVal bNoFade As Boolean = False)
        If Locked = True Then Exit Sub
        cLblMBtn_StopBV.Enabled = False
        lblClipPositionBV.Text = ""
        lblClipNameBV.Text = ""

        If BGVPlaylist.RunningPlaylistMode = True Then
            tmr_BG_ClipPlaylist.Stop()
            BGVPlaylist.RunningPlaylistMode = False
            BGVPlaylist.PlaylistItems = Nothing
        End If

        If frmUI.aborting = True Then Exit Sub
        ' The next clip's status is read before the stop path is chosen, because an Initializing
        ' clip forces the hard cut.
        Dim iGetStatus As _PlayerState = frmUI.mvp.getNextClipStatus(Me._3DIndex, _3DLayers.BG_ClipLayer)


        ' A hard cut is taken when the stop method is Cut, chroma is enabled on this display,
        ' bNoFade is set, or the next clip is still Initializing. Otherwise the fade path runs.
        ' Plain Or evaluates every operand, so Displays(Me._3DIndex) is always read. Example: stop
        ' method not Cut, chroma off, bNoFade False and status Playing gives the fade.
        If _BGStop2Level = StopClipMethod.Cut Or Displays(Me._3DIndex).EnableChroma = True Or bNoFade = True Or iGetStatus = _PlayerState.Initializing Then
            'hard cut because cutting is fast

            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.BG_ClipLayer)


        Else

            If frmUI.aborting = True Then Exit Sub
            ' The fade path does not call closeClip. The clip is replaced by an empty bitmap tiled
            ' best-fit, crossfading over 0.25.
            frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.BG_ClipLayer, _ResizeOptions._TileBestFit, 0)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BG_ClipLayer, "Crossfade", 0.25)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.BG_ClipLayer, IntPtr.Zero.ToInt64)
        End If

        '#####RESET POB HERE 
        pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' The old image is kept, then disposed only after the panel holds its replacement, so the
        ' panel never points at a disposed image. The clone survives End Using, while the resource
        ' instance is disposed there.
        Dim oldBVImage As Image = pnl_BVprogram.BackgroundImage
        Using bmpTransparentBG As Image = My.Resources.TransparentBG
            pnl_BVprogram.BackgroundImage = bmpTransparentBG.Clone
        End Using
        If oldBVImage IsNot Nothing Then oldBVImage.Dispose()

        pnl_BVprogram.BackgroundImageSRC = ""
        ' Update repaints the panel at once instead of waiting for the next paint message.
        pnl_BVprogram.Update()

        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        SetLabelText_ThreadSafe(lblClipNameBV, "")
        lblLoopBV.Image = Nothing
        ' With both buttons set to None, their MouseUp_Custom handlers ignore clicks until another
        ' action sets a type again.
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_StopBV.Enabled = True
    End Sub
    Private Sub cLblMBtn_StopNBV_MouseUp_Custom(ByVal ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_StopNBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.StopButton Then StopFGV()
    End Sub


    ''' <summary>
    ''' Foreground counterpart of StopBGV, using the FG clip layer, the FG stop method, the FG
    ''' playlist timer and the NBV controls.
    ''' </summary>
    Sub StopFGV(Optional ByVal bNoFade As Boolean = False)
        If Locked = True Then Exit Sub
        cLblMBtn_StopNBV.Enabled = False

        lblClipPositionNBV.Text = ""
        lblClipNameNBV.Text = ""

        If FGVPlaylist.RunningPlaylistMode = True Then
            FGVPlaylist.RunningPlaylistMode = False
            tmr_FG_ClipPlaylist.Stop()
            FGVPlaylist.PlaylistItems = Nothing
        End If

        If frmUI.aborting = True Then Exit Sub
        Dim iGetStatus As _PlayerState = frmUI.mvp.getNextClipStatus(Me._3DIndex, _3DLayers.FG_ClipLayer)

        If _FGStop2Level = StopClipMethod.Cut Or Displays(Me._3DIndex).EnableChroma = True Or bNoFade = True Or iGetStatus = _PlayerState.Initializing Then
            'hard cut because cutting is fast

            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.FG_ClipLayer)


        Else

            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.FG_ClipLayer, _ResizeOptions._TileBestFit, 0)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.FG_ClipLayer, "Crossfade", 0.25)
            If frmUI.aborting = True Then Exit Sub
            frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.FG_ClipLayer, IntPtr.Zero.ToInt64)
        End If

        '#####RESET POB HERE
        pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
        ' The panel receives a clone of the transparent resource, tiled.
        pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone

        pnl_NBVprogram.BackgroundImageSRC = ""
        pnl_NBVprogram.Update()

        SetLabelText_ThreadSafe(lblClipPositionNBV, "")
        SetLabelText_ThreadSafe(lblClipNameNBV, "")
        lblLoopNBV.Image = Nothing
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_StopNBV.Enabled = True
    End Sub

    ''' <summary>
    ''' Dispatches on the type the button currently shows: Pause calls PauseBGV, Play calls PlayBGV,
    ''' and None does nothing.
    ''' </summary>
    Private Sub cLblMBtn_PlayPauseBV_MouseUp_Custom(ByVal ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_PlayPauseBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.PauseButton Then
            PauseBGV()
        ElseIf ButtonType = cLblMediaButton.MediaButtonType.PlayButton Then
            PlayBGV()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the BG clip between paused and playing. The status is read first: Paused resumes the
    ''' clip and shows the Pause button, while any other state pauses it and shows Play.
    ''' </summary>
    Sub PauseBGV()
        If Locked = True Then Exit Sub

        Dim eStatus As _PlayerState = frmUI.mvp.getCurrentClipStatus(Me._3DIndex, _3DLayers.BG_ClipLayer)

        ' The playlist timer is flipped by its own Enabled state, not by the clip status read
        ' above.
        If BGVPlaylist.RunningPlaylistMode = True Then
            If tmr_BG_ClipPlaylist.Enabled = True Then
                tmr_BG_ClipPlaylist.Stop()
            Else
                tmr_BG_ClipPlaylist.Start()
            End If
        End If

        'if paused -> play it
        If frmUI.aborting = True Then Exit Sub
        If eStatus = _PlayerState.Paused Then
            frmUI.mvp.playClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
            cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        Else
            frmUI.mvp.pauseClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
            cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        End If
    End Sub

    Private Sub cLblMBtn_PlayPauseNBV_MouseUp_Custom(ByVal ButtonType As cLblMediaButton.MediaButtonType) Handles cLblMBtn_PlayPauseNBV.MouseUp_Custom
        If ButtonType = cLblMediaButton.MediaButtonType.PauseButton Then
            PauseFGV()
        ElseIf ButtonType = cLblMediaButton.MediaButtonType.PlayButton Then
            PlayFGV()
        End If
    End Sub

    ''' <summary>
    ''' Foreground counterpart of PauseBGV, using the FG clip layer, the FG playlist timer and the
    ''' NBV play/pause button.
    ''' </summary>
    Sub PauseFGV()
        If Locked = True Then Exit Sub

        Dim eStatus As _PlayerState = frmUI.mvp.getCurrentClipStatus(Me._3DIndex, _3DLayers.FG_ClipLayer)

        If FGVPlaylist.RunningPlaylistMode = True Then
            If tmr_FG_ClipPlaylist.Enabled = True Then
                tmr_FG_ClipPlaylist.Stop()
            Else
                tmr_FG_ClipPlaylist.Start()
            End If
        End If

        'if paused -> play it
        If frmUI.aborting = True Then Exit Sub
        If eStatus = _PlayerState.Paused Then
            frmUI.mvp.playClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
            cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
        Else
            frmUI.mvp.pauseClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
            cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton
        End If
    End Sub

    Private Sub cLblMBtn_PlayBV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        PlayBGV()
    End Sub

    ''' <summary>
    ''' Restarts the playlist timer if a playlist is running, plays the BG clip, and shows the Pause
    ''' button so the next click pauses.
    ''' </summary>
    Private Sub PlayBGV()
        If Locked = True Then Exit Sub
        If BGVPlaylist.RunningPlaylistMode = True Then
            tmr_BG_ClipPlaylist.Start()
        End If
        If frmUI.aborting = True Then Exit Sub
        frmUI.mvp.playClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
    End Sub

    Private Sub cLblMBtn_PlayNBV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Foreground counterpart of PlayBGV.
    ''' </summary>
    Private Sub PlayFGV()
        If Locked = True Then Exit Sub
        If FGVPlaylist.RunningPlaylistMode = True Then
            tmr_FG_ClipPlaylist.Start()
        End If
        If frmUI.aborting = True Then Exit Sub
        frmUI.mvp.playClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton
    End Sub

    ''' <summary>
    ''' Empties QueuedSrcPath, dropping whatever source was queued.
    ''' </summary>
    Private Sub ClearQueueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        QueuedSrcPath = ""
    End Sub


    Sub InitializeDB() 'Platform specific
        InitPOP_DB()
    End Sub

    ''' <summary>
    ''' Creates the database when it does not exist, sets the connection string and tests it, then
    ''' ensures a table exists for the event name. Each failure logs and returns, leaving the later
    ''' steps undone.
    ''' </summary>
    Sub InitPOP_DB() 'Shared
        LOG.AddMSG("uc_PlayCntrl->Inititialize POP_DB", False)
        If frmUI.aborting = True Then Exit Sub

        If myDB.DoesDBExist() = False Then
            If myDB.CreateDB() = False Then
                LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create default DB failed", True)
                Exit Sub
            End If
        End If

        myDB.ConnectionString = "User id=root;database=launchpad;server=127.0.0.1;password=YOUR_DB_PASSWORD"
        If myDB.TestConnection() = False Then
            LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Connection to DataBase Failed", True)
            Exit Sub
        End If

        ' A blank name is replaced by "default_event", so the check below always passes. The name
        ' is cleaned by CleanString4Paths and stored back into the settings, so table creation and
        ' db_AddRecord both use the cleaned form.
        If glob_ProgramSettings.POP_DB_EventName.Trim = "" Then
            glob_ProgramSettings.POP_DB_EventName = "default_event"
        End If

        If glob_ProgramSettings.POP_DB_EventName.Trim <> "" Then
            glob_ProgramSettings.POP_DB_EventName = CleanString4Paths(glob_ProgramSettings.POP_DB_EventName.Trim).Trim
            If myDB.DoesTableExist(glob_ProgramSettings.POP_DB_EventName) = False Then
                'create table
                LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create Table " & glob_ProgramSettings.POP_DB_EventName, False)
                If frmUI.aborting = True Then Exit Sub
                myDB.TableMGMNT(glob_ProgramSettings.POP_DB_EventName, True, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rejects a duration below 0 or from 32000 up, and a blank name, with a logged error. A path
    ''' keeps only its file name: for "C:\clips\intro.mov" the last "\" is at 8, so Substring(9, 18
    ''' - 8 - 1) gives "intro.mov", which is then cleaned. The record is written only while
    ''' myDB.Working is True and is otherwise dropped without a message.
    ''' </summary>
    Private Sub db_AddRecord(ByVal ClipName As String, ByVal PlayDuration As Double)
        If PlayDuration < 0 Or PlayDuration >= 32000 Or ClipName.Trim = "" Then
            LOG.AddMSG("uc_PlayCntrl->db_AddRecord Duration or Clip Name was invalid. Duration was (" & PlayDuration.ToString & ") ClipName was (" & ClipName.ToString & ")", True)
            Exit Sub
        End If
        If ClipName.Contains("\") = True Then
            Dim idx As Integer = 0
            idx = ClipName.LastIndexOf("\")
            ClipName = ClipName.Substring(idx + 1, ClipName.Length - idx - 1)
            ClipName = CleanString4Paths(ClipName)
        End If
        If myDB.Working = True Then
            myDB.AddRecord(glob_ProgramSettings.POP_DB_EventName, my_Display_Name, ClipName, PlayDuration)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the form instance is absent, disposed, or aborting, and returns False only
    ''' when none of these holds.
    ''' </summary>
    Private Function isFrmUiOk() As Boolean
        If My.Forms.m_frmUI Is Nothing = True Then
            Return True
        ElseIf frmUI.IsDisposed Then
            Return True
        ElseIf frmUI.aborting Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs on the worker thread and expects e.Argument to be an Object array {clip name,
    ''' duration}. Every rejection sets Cancel and an "ERROR:" result. Because Cancelled is set, the
    ''' completion handler logs only its generic cancellation line and does not read that text.
    ''' </summary>
    Private Sub db_BG_bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles db_BG_bgWorker.DoWork
        If e Is Nothing = True OrElse e.Argument Is Nothing = True Then Exit Sub

        Dim objArgs() As Object = Nothing
        Try
            ' CType throws for any argument that is not an Object array. The catch turns that into
            ' Nothing, so it follows the same error path as a missing array.
            objArgs = CType(e.Argument, Object())
        Catch ex As Exception
            objArgs = Nothing
        End Try
        If objArgs Is Nothing = True OrElse objArgs.Length <> 2 Then
            e.Cancel = True : e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS" & If(objArgs Is Nothing, "() were passed NULL", "() were not length = 2") : Exit Sub
        End If

        If objArgs(0) Is Nothing Or objArgs(1) Is Nothing Then e.Cancel = True : e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING" : Exit Sub

        Dim Arg_ClipName As String = ""
        Dim ERR As Boolean = False
        Try
            Arg_ClipName = CType(objArgs(0), String)
        Catch ex As Exception
            e.Cancel = True : e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING" : ERR = True
        End Try
        If ERR = True Then Exit Sub

        Dim Arg_Dur As Double = 0.0
        Try
            ' VB conversion accepts numeric values and numeric strings, so a string "2.5" becomes
            ' 2.5, while non-numeric input lands in the catch.
            Arg_Dur = CType(objArgs(1), Double)
        Catch ex As Exception
            e.Cancel = True : e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length" : ERR = True
        End Try
        If ERR = True Then Exit Sub

        ' Requires a duration above 0, stricter than db_AddRecord's lower bound, so zero-length
        ' plays never reach the database. The upper bound of 32000 is still checked inside
        ' db_AddRecord.
        If Arg_ClipName <> "" And Arg_Dur > 0 Then
            ' Invoke runs db_AddRecord synchronously on this worker thread, so the database write
            ' happens off the UI thread.
            Dim dAdd As db_AddRecord_del = AddressOf db_AddRecord
            dAdd.Invoke(Arg_ClipName, Arg_Dur)
            e.Cancel = False : e.Result = "OK:ucPlayCntrl->db_BG_bgWorker COMPLETE for " & _3DIndex.ToString : Exit Sub
        Else
            e.Cancel = True : e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0" : Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Same validation and write as the BG worker. A separate worker lets a BG and an FG record be
    ''' in flight at once, since one BackgroundWorker cannot start again while busy.
    ''' </summary>
    Private Sub db_FG_bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles db_FG_bgWorker.DoWork
        If e Is Nothing = True OrElse e.Argument Is Nothing = True Then Exit Sub

        Dim objArgs() As Object = Nothing
        Try
            objArgs = CType(e.Argument, Object())
        Catch ex As Exception
            objArgs = Nothing
        End Try
        If objArgs Is Nothing = True OrElse objArgs.Length <> 2 Then
            e.Cancel = True : e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS" & If(objArgs Is Nothing, "() were passed NULL", "() were not length = 2") : Exit Sub
        End If

        If objArgs(0) Is Nothing Or objArgs(1) Is Nothing Then e.Cancel = True : e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING" : Exit Sub

        Dim Arg_ClipName As String = ""
        Dim ERR As Boolean = False
        Try
            Arg_ClipName = CType(objArgs(0), String)
        Catch ex As Exception
            e.Cancel = True : e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING" : ERR = True
        End Try
        If ERR = True Then Exit Sub

        Dim Arg_Dur As Double = 0.0
        Try
            Arg_Dur = CType(objArgs(1), Double)
        Catch ex As Exception
            e.Cancel = True : e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to DBL" : ERR = True
        End Try
        If ERR = True Then Exit Sub

        If Arg_ClipName <> "" And Arg_Dur > 0 Then

            Dim dAdd As db_AddRecord_del = AddressOf db_AddRecord
            dAdd.Invoke(Arg_ClipName, Arg_Dur)
            e.Cancel = False : e.Result = "OK:ucPlayCntrl->db_FG_bgworker COMPLETE for " & _3DIndex.ToString : Exit Sub
        Else
            e.Cancel = True : e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0" : Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Shared by both workers. It checks Error, then Cancelled, then the result, each exiting after
    ''' its own log line.
    ''' </summary>
    Private Sub db_bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles db_FG_bgWorker.RunWorkerCompleted, db_BG_bgWorker.RunWorkerCompleted
        If e Is Nothing = True Then Exit Sub
        If e.Error Is Nothing = False Then LOG.AddMSG("ucPlayCntrl->db_bgWorker failed " & e.Error.Message, True) : Exit Sub
        If e.Cancelled = True Then LOG.AddMSG("ucPlayCntrl->db_bgWorker cancelled, record was not added", True) : Exit Sub
        If e.Result Is Nothing = True Then Exit Sub
        Dim sResult As String = Nothing
        Try
            sResult = TryCast(e.Result, String)
        Catch ex As Exception
            sResult = Nothing
        End Try
        If sResult Is Nothing = True Then Exit Sub
        ' The result must split into exactly two parts. "ERROR:x" logs "x", an "OK:" result logs
        ' nothing, and error text that contains another colon yields three parts and is not
        ' logged.
        If sResult.Contains(":") = True Then
            Dim arrTmp() As String = sResult.Split(":"c)
            If arrTmp Is Nothing = False AndAlso arrTmp.Length = 2 Then
                If arrTmp(0) = "ERROR" Then
                    LOG.AddMSG(arrTmp(1), True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips Locked. While it is True, the hide, loop, stop, pause and play actions above return at
    ''' their first check.
    ''' </summary>
    Private Sub picLock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLock.Click
        If Locked = True Then
            Locked = False
        Else
            Locked = True
        End If
    End Sub

    Private Sub lblClipPositionBV_Click(sender As Object, e As EventArgs) Handles lblClipPositionBV.Click

    End Sub

    Private Sub tmrDraw_FGOverlay_Tick(sender As Object, e As EventArgs) Handles tmrDraw_FGOverlay.Tick


    End Sub

End Class
