' Tracks the foreground and background clips of one player channel. On a timer it refreshes the
' foreground transport buttons, remaining-time label, loop icon and thumbnail panel, and it logs
' how long each clip ran through background workers. Each timer tick polls the player (frmUI.mvp)
' for the foreground clip's state and file name, then passes the name to GrabThumb4Panel and
' UpdateDB_FGV. UpdateDB_FGV and UpdateDB_BGV each keep one open record per layer (a start time
' plus a source name), which POP_DB_RecordRunTime closes by queueing {name, seconds} on that
' layer's worker. Templates load through PassTemplateXML into Load_ForegroundBugs or
' Load_BackgroundBugs, and RemoveExisting_FGTemplate first frees the previous foreground
' template's bitmaps. frmUI.aborting is checked before player calls throughout, so shutdown skips
' them.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.IO.MemoryMappedFiles
Imports System.Runtime.InteropServices
Imports System.Math, System.Array
Imports System.Threading

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    'For the Database monitors


    'only 1

#Region "Database Interaction"

    ''' <summary>
    ''' Keeps one open run-time record for the background layer in POP_BGVMedia_Start and
    ''' POP_BGVMedia_Src, and closes it when the reported name changes or goes empty. A record is
    ''' open when the start is not Nothing (for a DateTime, Nothing is DateTime.MinValue) and the
    ''' source is non-empty. Example: ticks reporting "a.mp4", "a.mp4", "b.mp4", "b.mp4" open a on
    ''' the first tick, leave it alone on the second, close it on the third and open b on the
    ''' fourth. The close clears the source, so the next call takes the start branch.
    ''' </summary>
    Private Sub UpdateDB_BGV(ByVal RunningName As String)

        If RunningName.Trim = "" Then
            'Nothing is running. Is there an active record that needs to be closed
            If ((POP_BGVMedia_Start <> Nothing) And (POP_BGVMedia_Src <> "")) Then
                'there is an active record to Close
                POP_DB_RecordRunTime(_3DLayers.BG_ClipLayer, POP_BGVMedia_Start, POP_BGVMedia_Src)
                POP_BGVMedia_Start = Nothing
                POP_BGVMedia_Src = ""
            End If

        ElseIf POP_BGVMedia_Src.Trim.ToLower <> RunningName.Trim.ToLower Then
            'The currently running media is different than what we have a record of starting
            'Event order could be throwing this off
            'close the current active record
            If ((POP_BGVMedia_Start <> Nothing) And (POP_BGVMedia_Src <> "")) Then
                'there is an active record to Close
                If Not POP_DB_RecordRunTime(_3DLayers.BG_ClipLayer, POP_BGVMedia_Start, POP_BGVMedia_Src) Then Exit Sub
                POP_BGVMedia_Start = Nothing
                POP_BGVMedia_Src = ""
            Else
                'Nothing to Close!
                'So a File is running and SRC = ""
                POP_BGVMedia_Src = RunningName
                ' Starts timing the new clip. Later calls compare names trimmed and lower-cased,
                ' so the same file reported with different case or spacing keeps this record.
                POP_BGVMedia_Start = Now


            End If

        Else
            'Running BG Video = Running File Name
            'do nothing!
        End If

    End Sub

    ''' <summary>
    ''' Queues one run-time row for the layer's worker as {name, seconds}. Elapsed time is taken
    ''' before any wait below, so the 500 ms pause is not counted. For example, a clip started at
    ''' 10:00:00.0 and closed at 10:02:30.5 gives 150.5. The row is dropped when the worker has a
    ''' cancellation pending or when aborting; False when the worker is still busy after the wait.
    ''' </summary>
    Private Function POP_DB_RecordRunTime(ByVal Layer As _3DLayers, ByVal dStartingDateTime As DateTime, ByVal sMediaName As String) As Boolean
        Dim EndingDateTime As DateTime = Now
        Dim ElapsedTime As TimeSpan = EndingDateTime.Subtract(dStartingDateTime)
        ''MySQL servers have to be set to actually accept high precision numbers or they round and truncate
        ''So we are going to send in a value in seconds.

        If Layer = _3DLayers.FG_ClipLayer Then
            ' The foreground and background branches are identical apart from the worker they use,
            ' so each layer has at most one outstanding write at a time.
            If db_FG_bgWorker.CancellationPending = False Then
                If db_FG_bgWorker.IsBusy = False Then
                    If frmUI.aborting() = False Then
                        db_FG_bgWorker.RunWorkerAsync(New Object() {sMediaName, ElapsedTime.TotalSeconds})
                    End If
                Else
                    'Wait 500ms or more to see if it clears up
                    Dim dWaitStart As DateTime = Now
                    ' Application.DoEvents keeps the UI and its timers running during the wait,
                    ' and the loop ends early once aborting turns True.
                    Do Until Now >= dWaitStart.AddMilliseconds(500) Or frmUI.aborting
                        Application.DoEvents()
                    Loop
                    ' Busy state is read again after the wait. If the worker is still busy the
                    ' function returns False so the caller can keep its record; a pending
                    ' cancellation or aborting falls through to True with no write.
                    If db_FG_bgWorker.CancellationPending = False Then
                        If db_FG_bgWorker.IsBusy = False Then
                            If frmUI.aborting() = False Then
                                db_FG_bgWorker.RunWorkerAsync(New Object() {sMediaName, ElapsedTime.TotalSeconds})
                                LOG.AddMSG("ucPlaycntrl->ProcessFGVideo 1 -> Cannot write to DB. IsBusy", True)
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        ElseIf Layer = _3DLayers.BG_ClipLayer Then
            ' Same sequence as the foreground branch, using db_BG_bgWorker.
            If db_BG_bgWorker.CancellationPending = False Then
                If db_BG_bgWorker.IsBusy = False Then
                    If frmUI.aborting() = False Then
                        db_BG_bgWorker.RunWorkerAsync(New Object() {sMediaName, ElapsedTime.TotalSeconds})
                    End If
                Else
                    'Wait 500ms or more to see if it clears up
                    Dim dWaitStart As DateTime = Now
                    Do Until Now >= dWaitStart.AddMilliseconds(500) Or frmUI.aborting
                        Application.DoEvents()
                    Loop
                    If db_BG_bgWorker.CancellationPending = False Then
                        If db_BG_bgWorker.IsBusy = False Then
                            If frmUI.aborting() = False Then
                                db_BG_bgWorker.RunWorkerAsync(New Object() {sMediaName, ElapsedTime.TotalSeconds})
                                LOG.AddMSG("ucPlaycntrl->ProcessBGVideo 1 -> Cannot write to DB. IsBusy", True)
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        End If

        ' True means the row was queued or deliberately skipped (worker cancelling, or aborting).
        ' Only a worker that stays busy through the wait gives False.
        Return True
    End Function

#End Region

#Region "FG TEMPLATE Functions"

    Private Sub tmr_FG_ClipProperties_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrFGClipProperties.Tick

        ' The timer is stopped while the tick runs because POP_DB_RecordRunTime may call
        ' Application.DoEvents, which could otherwise deliver another tick and re-enter this
        ' processing.
        tmrFGClipProperties.Enabled = False
        Process_FG_VideoProperties()
        tmrFGClipProperties.Enabled = True

    End Sub

    ''' <summary>
    ''' Does one poll of the foreground layer: it reads state and file name, swaps out a
    ''' "__BITMAP__" clip, refreshes the thumbnail, sets the buttons for the state and updates the
    ''' run-time record. An exception while reading the file name skips the rest of the tick,
    ''' leaving buttons and record as they were.
    ''' </summary>
    Private Sub Process_FG_VideoProperties()
        '====================================================
        ' UPDATE POSITION INFORMATION
        '====================================================
        If frmUI.aborting() = False Then
            'This is just a sloppy way of resetting/clearing the frames it seems.
            frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)
            If frmUI.aborting = False Then
                Dim PlyrState As _PlayerState = frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)
                ' "NOTSET" marks a name that was never read; it is treated like an empty name
                ' below.
                Dim sClipFileName As String = "NOTSET"
                Dim bErr As Boolean = False

                Try
                    If frmUI.aborting Then Exit Sub
                    sClipFileName = frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_ClipLayer)
                Catch e As Exception
                    If e.Message Is Nothing Then
                        LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->FG->getClipName Error", True)
                    Else
                        LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->FG->getClipName Error" & ":" & e.Message.ToString, True)

                    End If

                    bErr = True
                End Try

                If bErr = False Then
                    'Workaround for the [RadPlay] blowing up.
                    'since it's never Stop(ed), and yet MVPlay wants to Playe it
                    If sClipFileName IsNot Nothing AndAlso sClipFileName.ToUpper = "__BITMAP__" Then
                        frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
                        frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
                    End If

                    ' In VB the = comparison treats Nothing and "" alike, so this blanks a missing
                    ' name or the exact-case marker. The thumbnail then resets and the open record
                    ' closes.
                    If sClipFileName = vbNullString Or sClipFileName = "__BITMAP__" Then
                        sClipFileName = New String("")
                    End If

                    'Only look for Thumbnail if the clip actually changed!
                    GrabThumb4Panel(_3DLayers.FG_ClipLayer, sClipFileName)


                    ' A real name drives the buttons from the player state. The run-time record is
                    ' updated with the name whatever the state, so a paused or stopped clip whose
                    ' name is still reported keeps its record open.
                    If sClipFileName.Trim <> "" And sClipFileName.Trim.ToUpper <> "NOTSET" And sClipFileName.Trim.ToUpper <> "__BITMAP__" Then
                        'When setting clip BV and NBV. Both names should be the same.
                        Select Case PlyrState
                            Case _PlayerState.Running
                                SetFGButtons_Running(sClipFileName)
                            Case _PlayerState.Paused
                                SetFGButtons_Paused(sClipFileName)

                            ' Every state other than Running and Paused clears the buttons and
                            ' labels.
                            Case _PlayerState.Dimentioned, _PlayerState.Uninitialized, _PlayerState.Stopped
                                SetFGButtons_Stopped()
                            Case _PlayerState.ClipError
                                SetFGButtons_Stopped()
                        End Select

                        Call UpdateDB_FGV(sClipFileName)
                    Else
                        ' With no usable name the controls are cleared and the open foreground
                        ' record, if any, is closed.
                        SetFGButtons_Stopped()
                        Call UpdateDB_FGV("")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the time left in the foreground clip as text: duration minus position, formatted by
    ''' SecondsToTimeFormat. Example: duration 30 and position 12.5 give 17.5 seconds to format. A
    ''' negative position gives "-/-", aborting gives "", and a position past the duration formats
    ''' 0.
    ''' </summary>
    Private Function GetFGClipPosition() As String
        Dim sResult As String = ""
        Dim dClipPosition As Double = -1
        If frmUI.aborting() Then
            sResult = ""
            Return sResult
        End If
        dClipPosition = frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.FG_ClipLayer, True)
        If dClipPosition < 0 Then
            sResult = "-/-"
        Else
            Dim sClipPosition As String = String.Format("{0,3:f3}", dClipPosition)


            Dim ClipSegmentLength As Double = -1
            If frmUI.aborting() Then
                sResult = ""
                Return sResult
            End If
            ClipSegmentLength = frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.FG_ClipLayer, True)
            ' A negative duration is clamped to 0, so any positive position then exceeds it and
            ' the result is 0.
            If ClipSegmentLength < 0 Then ClipSegmentLength = 0

            Dim dPositionValue As Double = 0
            If ClipSegmentLength >= dClipPosition Then
                dPositionValue = ClipSegmentLength - dClipPosition
            End If


            If dPositionValue >= 0 Then
                sResult = SecondsToTimeFormat(dPositionValue)
            End If
        End If
        Return sResult

    End Function

    ''' <summary>
    ''' Sets the foreground controls for a playing clip: stop and pause buttons, the remaining-time
    ''' label, the file name without its folder, and a loop icon. It is called on each tick while
    ''' the clip runs, so the time label refreshes every tick.
    ''' </summary>
    Private Sub SetFGButtons_Running(ByVal sFilePath As String)
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition)

        lblClipNameNBV.Visible = True
        Dim sFileName As String = ""
        Dim fi As FileInfo = Nothing
        ' FileInfo is used only to strip the folder. A path it rejects throws and leaves the name
        ' label empty.
        Try
            fi = New IO.FileInfo(sFilePath)
        Catch ex As Exception
            fi = Nothing
        End Try
        If Not fi Is Nothing Then
            sFileName = fi.Name
        End If
        fi = Nothing
        SetLabelText_ThreadSafe(lblClipNameNBV, sFileName)

        lblLoopNBV.Visible = True
        ' -255 is the starting value. The loop icon changes only when the player is queried (not
        ' aborting) and returns a different value.
        Dim numLoops As Int32 = -255

        If frmUI.aborting() = False Then
            numLoops = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)
            If numLoops <> -255 Then
                ' A loop count of 0 shows the endless-loop icon; any other value shows the
                ' single-play icon.
                If numLoops = 0 Then
                    'Loops forever
                    Try
                        ' Clone gives the label its own copy of the resource image. Failures are
                        ' swallowed and leave the previous icon.
                        lblLoopNBV.Image = My.Resources.mobius32.Clone
                    Catch ex As Exception
                        Dim err As String = ex.Message
                    End Try
                Else
                    'Something is running
                    Try
                        lblLoopNBV.Image = My.Resources.x1_32.Clone
                    Catch ex As Exception
                        Dim err As String = ex.Message
                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as SetFGButtons_Running except the second button shows Play instead of Pause.
    ''' </summary>
    Private Sub SetFGButtons_Paused(ByVal sFilePath As String)
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton

        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition)

        lblClipNameNBV.Visible = True
        Dim sFileName As String = ""
        Dim fi As FileInfo = Nothing
        Try
            fi = New IO.FileInfo(sFilePath)
        Catch ex As Exception
            fi = Nothing
        End Try
        If Not fi Is Nothing Then
            sFileName = fi.Name
        End If
        fi = Nothing
        SetLabelText_ThreadSafe(lblClipNameNBV, sFileName)

        lblLoopNBV.Visible = True
        Dim numLoops As Int32 = -255
        If frmUI.aborting() = False Then
            numLoops = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)
            If numLoops <> -255 Then
                If numLoops = 0 Then
                    'Loops forever
                    Try
                        lblLoopNBV.Image = My.Resources.mobius32.Clone
                    Catch ex As Exception
                        Dim err As String = ex.Message
                    End Try

                Else
                    'Something is running
                    Try
                        lblLoopNBV.Image = My.Resources.x1_32.Clone
                    Catch ex As Exception
                        Dim err As String = ex.Message
                    End Try

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears the foreground controls: both buttons get no symbol, and each label is emptied before
    ''' being hidden and repainted.
    ''' </summary>
    Private Sub SetFGButtons_Stopped()
        Me.cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        'Setting a play button on LINE IN would just be bad.
        Me.cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        SetLabelText_ThreadSafe(lblClipPositionNBV, "")
        lblClipPositionNBV.Visible = False
        lblClipPositionNBV.Invalidate()

        SetLabelText_ThreadSafe(lblClipNameNBV, "")
        lblClipNameNBV.Visible = False
        lblClipNameNBV.Invalidate()

        Me.lblLoopNBV.Image = Nothing
        lblLoopNBV.Visible = False
    End Sub

    ''' <summary>
    ''' Foreground counterpart of UpdateDB_BGV, using POP_FGVMedia_Start, POP_FGVMedia_Src and the
    ''' foreground worker. A failed close while the name changes keeps the record for a retry, while
    ''' a failed close on an empty name still clears it.
    ''' </summary>
    Private Sub UpdateDB_FGV(ByVal RunningName As String)
        If RunningName.Trim = "" Then
            'Nothing is running. Is there an active record that needs to be closed
            If ((POP_FGVMedia_Start <> Nothing) And (POP_FGVMedia_Src <> "")) Then
                'there is an active record to Close
                POP_DB_RecordRunTime(_3DLayers.FG_ClipLayer, POP_FGVMedia_Start, POP_FGVMedia_Src)
                POP_FGVMedia_Start = Nothing
                POP_FGVMedia_Src = ""
            End If

        ElseIf POP_FGVMedia_Src.Trim.ToLower <> RunningName.Trim.ToLower Then
            'The currently running media is different than what we have a record of starting
            'Event order could be throwing this off
            'close the current active record
            If ((POP_FGVMedia_Start <> Nothing) And (POP_FGVMedia_Src <> "")) Then
                'there is an active record to Close
                If Not POP_DB_RecordRunTime(_3DLayers.FG_ClipLayer, POP_FGVMedia_Start, POP_FGVMedia_Src) Then Exit Sub
                POP_FGVMedia_Start = Nothing
                POP_FGVMedia_Src = ""
            Else
                'Nothing to Close!
                'So a File is running and SRC = ""
                POP_FGVMedia_Src = RunningName
                POP_FGVMedia_Start = Now

            End If

        Else
            'Running FG Video = Running File Name
            'do nothing!
        End If

    End Sub

    ''' <summary>
    ''' Draws a progress pie into a width × height box. The elapsed share is filled in faint gray,
    ''' the rest in translucent white, and a red 1° wedge outline marks the current position.
    ''' Example: total 60 and position 15 give CInt(360 × 0.25) = 90°, a quarter wedge.
    ''' </summary>
    Private Sub DrawPie(ByRef e As Graphics, ByVal dClipTotalLength As Double, ByVal dClipPosition As Double, ByVal iDrawWidth As Int32, ByVal iDrawHeight As Int32)

        Dim c1 As Color = Color.FromArgb(10, Color.Gray)
        Dim c2 As Color = Color.FromArgb(70, Color.White)
        Dim c3 As Color = Color.FromArgb(175, Color.Red)

        Dim brush_pie1 As New SolidBrush(c1)
        Dim brush_pie2 As New SolidBrush(c2)
        Dim pen_line As New Pen(c3)

        '-pie1 we created a Filled Pie wedge
        '-pie2 we filled the Rest of the pie with a different color
        '-pen_line we outlined the pie wedge
        Dim ClipAngle As Int32 = -1
        ' Nothing is drawn when either length is 1 or less, when the position has reached the
        ' total, or when the box is 1 pixel or smaller. The angle check below also skips results
        ' that round to 0 or 360.
        If dClipTotalLength > 1 And dClipPosition > 1 And dClipPosition < dClipTotalLength And iDrawWidth > 1 And iDrawHeight > 1 Then

            'dClipTotalLength is actually the clip's length times
            'dClipPosition is the position in the clip's length

            ClipAngle = CInt(360 * (dClipPosition / dClipTotalLength))

            If ClipAngle > 0 And ClipAngle < 360 Then
                Dim rect As New Rectangle(0, 0, iDrawWidth, iDrawHeight)  'Where to draw on the bitmap
                ' With the default prepend order the rotation applies before this translation, so
                ' point (x, y) ends up at (y, height − x). Angle 0 then points straight up and
                ' angles grow clockwise, starting the pie at 12 o'clock. The mapped box covers the
                ' original area only when width equals height. The transform is still set on the
                ' Graphics when the method returns.
                e.TranslateTransform(0, (2 * rect.Y) + rect.Height)   'Move origin so the orientation is correct
                e.RotateTransform(-90) 'Rotate everything to an upright position

                e.SmoothingMode = SmoothingMode.AntiAlias
                e.FillPie(brush_pie1, rect, 0, ClipAngle)       'Draw the pie Filled in 1
                e.FillPie(brush_pie2, rect, ClipAngle, (360 - ClipAngle))       'Draw the rest of the pie Filled in 2
                e.DrawPie(pen_line, rect, ClipAngle, 1)
            End If
        End If

        c1 = Nothing
        c2 = Nothing
        ' Brushes and pens hold GDI handles, so they are disposed on every call, including when
        ' nothing was drawn.
        brush_pie1.Dispose()
        brush_pie1 = Nothing
        brush_pie2.Dispose()
        brush_pie2 = Nothing
        pen_line.Dispose()
        pen_line = Nothing
    End Sub

    ''' <summary>
    ''' Shows the thumbnail for a layer's clip as the background of that layer's panel, and records
    ''' the clip name in BackgroundImageSRC so the same clip is not reloaded on every tick. An empty
    ''' or "__BITMAP__" name resets the panel to the tiled transparent image, but only if the panel
    ''' currently shows a thumbnail.
    ''' </summary>
    Private Sub GrabThumb4Panel(ByVal Layer As _3DLayers, ByVal ClipName As String)
        '===================================================

        ClipName = ClipName.Trim
        If ClipName.Trim = "" Or ClipName.ToUpper.Trim = "__BITMAP__" Then
            If Layer = _3DLayers.BG_ClipLayer Then
                If pnl_BVprogram.BackgroundImageSRC <> "" Then
                    pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
                    pnl_BVprogram.BackgroundImage = My.Resources.TransparentBG.Clone()
                    pnl_BVprogram.BackgroundImageSRC = ""

                    pnl_BVprogram.Update()
                Else

                End If
            ElseIf Layer = _3DLayers.FG_ClipLayer Then
                If pnl_NBVprogram.BackgroundImageSRC <> "" Then

                    pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
                    pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone()
                    pnl_NBVprogram.BackgroundImageSRC = ""

                    pnl_NBVprogram.Update()
                Else

                End If
            End If
        Else
            If String.IsNullOrEmpty(ClipName) = False Then
                'A File Name Exists

                If Layer = _3DLayers.BG_ClipLayer Then
                    ' Names are compared trimmed and upper-cased; a match means this thumbnail is
                    ' already shown.
                    If pnl_BVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then
                        Exit Sub
                    End If
                ElseIf Layer = _3DLayers.FG_ClipLayer Then
                    If pnl_NBVprogram.BackgroundImageSRC.Trim.ToUpper = ClipName.Trim.ToUpper Then
                        Exit Sub
                    End If
                End If

                Dim ImgBMP As Image = Nothing
                'Single File Name
                Dim ThumbnailName As String = Path.GetFileNameWithoutExtension(ClipName)
                Dim TestPath As String = String.Empty
                ' Appends a trailing backslash to the shared setting itself, so every later reader
                ' of ClipDirectory sees it too.
                If Not glob_ProgramSettings.ClipDirectory.EndsWith("\") Then
                    glob_ProgramSettings.ClipDirectory &= "\"
                End If
                ' The thumbnail is looked up by the clip's base name in the Thumbs folder under
                ' the clip directory, .bmp first, then .jpg. Example: clip "D:\clips\Intro.mp4"
                ' with directory "D:\media" checks "D:\media\Thumbs\Intro.bmp", then
                ' "D:\media\Thumbs\Intro.jpg".
                If File.Exists(glob_ProgramSettings.ClipDirectory & "Thumbs\" & ThumbnailName & ".bmp") Then
                    TestPath = glob_ProgramSettings.ClipDirectory & "Thumbs\" & ThumbnailName & ".bmp"
                End If
                If String.IsNullOrEmpty(TestPath) Then
                    If File.Exists(glob_ProgramSettings.ClipDirectory & "Thumbs\" & ThumbnailName & ".jpg") Then
                        TestPath = glob_ProgramSettings.ClipDirectory & "Thumbs\" & ThumbnailName & ".jpg"
                    End If
                End If
                ' When neither file exists, TestPath stays empty, File.Exists returns False for
                ' it, and only a log line is written. The panel keeps its previous image and
                ' BackgroundImageSRC is unchanged, so the search repeats on the next call.
                If File.Exists(TestPath) Then

                    'Search for the Filename
                    'Get the image(as BMP)
                    'then get it into the foreground
                    ImgBMP = SafeImageFromFile(TestPath)

                    If ImgBMP IsNot Nothing Then
                        If Layer = _3DLayers.BG_ClipLayer Then

                            pnl_BVprogram.BackgroundImageLayout = ImageLayout.Stretch
                            Dim oldBGImg As Image = pnl_BVprogram.BackgroundImage
                            ' The panel gets a clone and the loaded image is disposed after the
                            ' branch, so the panel owns its own bitmap. The old background is
                            ' disposed only after the new one is assigned.
                            pnl_BVprogram.BackgroundImage = ImgBMP.Clone
                            If oldBGImg IsNot Nothing Then oldBGImg.Dispose()
                            pnl_BVprogram.BackgroundImageSRC = ClipName

                            pnl_BVprogram.Update()

                        ElseIf Layer = _3DLayers.FG_ClipLayer Then

                            pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Stretch
                            Dim oldFGImg As Image = pnl_NBVprogram.BackgroundImage
                            pnl_NBVprogram.BackgroundImage = ImgBMP.Clone
                            If oldFGImg IsNot Nothing Then oldFGImg.Dispose()
                            pnl_NBVprogram.BackgroundImageSRC = ClipName

                            pnl_NBVprogram.Update()

                        End If

                        ImgBMP.Dispose()
                        ImgBMP = Nothing
                    Else
                        ' On a load failure the panel falls back to the transparent tile, but
                        ' BackgroundImageSRC is not set, so the next call tries this thumbnail
                        ' again.
                        LOG.AddMSG("GrabThumb4Panel Attempt to Create Thumbnail for ucPlayControl Failed [" & TestPath & "]", True)
                        'need to make a black thumb or Reset a black Thumb
                        If Layer = _3DLayers.BG_ClipLayer Then

                            pnl_BVprogram.BackgroundImageLayout = ImageLayout.Tile
                            pnl_BVprogram.BackgroundImage = My.Resources.TransparentBG.Clone()

                            pnl_BVprogram.Update()

                        ElseIf Layer = _3DLayers.FG_ClipLayer Then

                            pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
                            pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone()

                            pnl_NBVprogram.Update()

                        End If
                    End If
                Else
                    LOG.AddMSG("GrabThumb4Panel Could not find matching thumbnail for " & ThumbnailName & " As .BMP or .JPG", True)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a graphics template from an XML file and applies it to the foreground bugs, or to the
    ''' background bugs when bShowOnBackground is True. A blank path, a missing file or a failed
    ''' deserialize does nothing.
    ''' </summary>
    Private Sub PassTemplateXML(ByVal FilePath As String, ByVal bShowOnBackground As Boolean, Optional ByVal bCalledByPlaylist As Boolean = False)
        If FilePath <> "" Then
            If File.Exists(FilePath) Then
                Dim xTemplate As New clsGFXTemplate
                If DeSerializeXmlData(FilePath, xTemplate) Then
                    If xTemplate IsNot Nothing Then
                        '=====================================================
                        If bShowOnBackground = False Then
                            ' A load not made by a playlist first stops that layer's bug playlist
                            ' by clearing its mode and items and setting PlayList_Cancel.
                            If bCalledByPlaylist = False Then
                                If FG_BugPlaylist.RunningPlaylistMode Then
                                    FG_BugPlaylist.RunningPlaylistMode = False
                                    FG_BugPlaylist.PlaylistItems = Nothing
                                    FG_BugPlaylist.PlayList_Cancel = True
                                End If
                            End If
                            'load this template into fg
                            Load_ForegroundBugs(xTemplate, IO.Path.GetFileNameWithoutExtension(FilePath))
                            ' Set after loading, so the flag is True here whatever the name
                            ' comparison in Load_ForegroundBugs decided. Draw_FGOverlay then
                            ' renders the new template.
                            Me.bThisIsANewFGBug = True
                            Draw_FGOverlay()
                        Else
                            If bCalledByPlaylist = False Then
                                If BG_BugPlaylist.RunningPlaylistMode Then
                                    BG_BugPlaylist.RunningPlaylistMode = False
                                    BG_BugPlaylist.PlaylistItems = Nothing
                                    BG_BugPlaylist.PlayList_Cancel = True
                                End If
                            End If
                            'load this template into bg
                            Load_BackgroundBugs(xTemplate, IO.Path.GetFileNameWithoutExtension(FilePath))
                            Me.bThisIsANewBGBug = True
                            Draw_BGOverlay()
                        End If
                    End If
                    FilePath = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a foreground template. It frees the previous one, then applies the new template's
    ''' scaler, wallpaper, layer sizes, intro video and animated PNGs, then restarts the block-move
    ''' timer of UcStatCrew1 and labels the stop button with the template name. With a Nothing
    ''' template, the stored reference is set to Nothing and the button is relabelled.
    ''' </summary>
    Private Sub Load_ForegroundBugs(ByVal tmpGFX As clsGFXTemplate, ByVal TemplateName As String)
        If tmpGFX IsNot Nothing Then
            If _ForegroundGfxTemplate IsNot Nothing Then
                'removes existing gfx items that have to be reloaded from the template into MVPlay2.5 from RAM
                RemoveExisting_FGTemplate()
            End If

            '====================================================================
            If tmpGFX.GfxElements IsNot Nothing AndAlso tmpGFX.GfxElements.Length > 0 Then
                ' These steps run only for a template with at least one graphics element. An empty
                ' template still replaces the stored one and relabels the button.
                SetExternalScalerWindow(tmpGFX.ScalerPreset)
                LoadTemplateWallpaper_FG(tmpGFX)
                ResizeLivelayer_FG(tmpGFX)
                ResizeBGVideo_FG(tmpGFX)
                PlayIntroVideo_FG(tmpGFX)
                LoadAPNGs_FG(tmpGFX)

                ' The block-move timer is paused while its interval values are reloaded and its
                ' pointer is reset to 1, and ApplyResultsBlockMove runs once before the timer
                ' restarts.
                frmUI.UcStatCrew1.tmrBlockMove.Enabled = False
                frmUI.UcStatCrew1.UpdateBlockIntervalValues()
                frmUI.UcStatCrew1.iLastPointer_Blocks = 1
                frmUI.UcStatCrew1.ApplyResultsBlockMove()
                frmUI.UcStatCrew1.tmrBlockMove.Enabled = True
            End If

            'see if the template name matches the one currently running
            If Me.cLblMBtn_Stop_FGBug.Text.Trim.ToUpper = TemplateName.Trim.ToUpper Then
                Me.bThisIsANewFGBug = False
            Else
                Me.bThisIsANewFGBug = True
            End If
        End If
        _ForegroundGfxTemplate = tmpGFX
        tmpGFX = Nothing

        cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, TemplateName)
    End Sub

    ''' <summary>
    ''' Takes the current foreground template off screen, releases its bitmaps, then clears
    ''' _ForegroundGfxTemplate. The template must not be Nothing, since it is dereferenced at once.
    ''' </summary>
    Private Sub RemoveExisting_FGTemplate()
        'Transitions out the currently active LIVE LAYER
        'Then removes it from MVPlay2.5 Memory freeing it from RAM

        If sLastUsedFGBugTransition.Trim = "" Then
            ' A blank last transition falls back to "Crossfade", so the hide call always has a
            ' named transition.
            sLastUsedFGBugTransition = "Crossfade"
        End If

        'Remove Intro Video From FG
        If _ForegroundGfxTemplate.BugIntroVideo.Trim <> "" Then
            Try
                ' If aborting is seen here the sub exits before disposing anything, leaving
                ' _ForegroundGfxTemplate set.
                If frmUI.aborting() Then Exit Sub
                ' The bugs overlay layer is hidden only when the template had an intro video: the
                ' transition is set with 0.3 as its numeric argument, then a zero bitmap handle is
                ' passed. Errors are logged and the removal continues.
                frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.BugsOverlayLayer, sLastUsedFGBugTransition, 0.3)
                If frmUI.aborting() Then Exit Sub
                If Not frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.BugsOverlayLayer, IntPtr.Zero.ToInt64) Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML-> Hide RunningBug Failed", True)
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed " & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("usPlayCntrl->PassTemplateXML SetBMP Failed", True)
                End If
            End Try

        End If

        'Remove APNGs from RAM
        Dim i32_APNG_Indx As Int32 = 0
        If _ForegroundGfxTemplate.GfxElements IsNot Nothing Then
            ' Each element's scaled bitmap and animation film strip are disposed and cleared; null
            ' elements and null parts are skipped.
            For i32_APNG_Indx = 0 To _ForegroundGfxTemplate.GfxElements.Length - 1
                If _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx) IsNot Nothing Then
                    'Remove the scaled BMP from memory
                    If _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).ScaledBMP IsNot Nothing Then
                        _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).ScaledBMP.Dispose()
                        _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).ScaledBMP = Nothing
                    End If
                    If _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).Gif_Animatior IsNot Nothing Then
                        If _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).Gif_Animatior.bPNGFramesVertFilmStrip IsNot Nothing Then
                            _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).Gif_Animatior.bPNGFramesVertFilmStrip.Dispose()
                            _ForegroundGfxTemplate.GfxElements(i32_APNG_Indx).Gif_Animatior.bPNGFramesVertFilmStrip = Nothing
                        End If
                    End If
                End If

            Next
        End If
        ' Clearing the reference leaves no stored foreground template until Load_ForegroundBugs
        ' assigns the new one.
        _ForegroundGfxTemplate = Nothing
    End Sub

#End Region

End Class
