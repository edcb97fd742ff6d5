' Stops, pauses and resumes clips on a background and a foreground video layer of one display,
' chosen by _3DIndex, and logs how long each foreground clip played to a database. Every playback
' action first checks Locked, which picLock toggles, and checks frmUI.aborting before each call
' into frmUI.mvp. When StopFGV ends a foreground clip that has a recorded start time and source,
' it hands the name and duration in seconds to db_FG_bgWorker. That worker's DoWork checks the
' pair and calls db_AddRecord off the UI thread. InitPOP_DB, reached through Initialize, creates
' the database if needed, sets the connection string, tests it and creates the event table.
Imports System.ComponentModel

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

#Region "Events"

    Public Enum MediaType
        None = 0
        Video = 1
        Picture = 2
    End Enum

    Public Enum BugOverlayStates
        NA = 0
        Hidden = 1
        Visible = 2
        TemporarilyHidden = 3
    End Enum

    Public Enum VideoResizeOptions
        StretchToFit = 0
        TileToBestFit = 1
        TileToNumber = 2
        NoResize = 3
    End Enum

    Public Enum OverlayResizeOptions
        StretchToFit = 0
        BestFit = 1
        Tile = 2
        NoResize = 3
    End Enum

    Public Enum StopClipMethod
        Cut = 0
        FadeToTransparent = 1
        FadeToBlack = 2
    End Enum

    ''' <summary>
    ''' PGM is 0 and the inputs take the next values in order, so Input1 is 1 and Input4 is 4.
    ''' </summary>
    Public Enum Live_Sources
        PGM = 0
        Input1
        Input2
        Input3
        Input4
    End Enum

    Private Delegate Sub MyDelSubForPlaylist()
    Private Delegate Sub MyPlaylistEventEventHandler()
    Public Delegate Sub MasterPlayListUpdateEventHandler(ByVal CalledBy As Short, ByVal Layer As Short, ByVal PlayThisItem As Integer)
    Public Delegate Sub SetLabelText_Delegate(ByVal Label As System.Windows.Forms.Label, ByVal text As String)

#End Region

#Region "Private Members"

    ''' <summary>
    ''' StopFGV reads the start time and source to decide whether a play record is written. A start
    ''' equal to Nothing (the default DateTime) means there is no pending record.
    ''' </summary>
    Private POP_NBVMedia_Start As DateTime
    Private POP_NBVMedia_End As DateTime
    Private POP_NBVMedia_Src As String

#End Region

#Region "Background Video"

    ''' <summary>
    ''' Ends the foreground clip, either at once or by a crossfade. It then resets the foreground
    ''' preview panel and labels and queues a play-duration record. bNoFade forces the immediate
    ''' stop-and-close path.
    ''' </summary>
    Public Sub StopFGV(Optional ByVal bNoFade As Boolean = False)
        If Locked Then Exit Sub
        ' The stop button stays disabled for the whole method because the wait loop below pumps
        ' messages with DoEvents. Without this, a second click could re-enter StopFGV while the
        ' first call is still running.
        Me.cLblMBtn_StopNBV.Enabled = False
        lblClipPositionNBV.Visible = False
        lblClipNameNBV.Visible = False

        ' Leaving playlist mode stops the timer and drops the item array, so no further playlist
        ' item is started after the stop.
        If FGVPlaylist.RunningPlaylistMode = True Then
            FGVPlaylist.RunningPlaylistMode = False
            tmr_FG_ClipPlaylist.Stop()
            FGVPlaylist.PlaylistItems = Nothing
        End If

        If frmUI.aborting Then Exit Sub
        Dim state As _PlayerState = CType(frmUI.mvp.getNextClipStatus(Me._3DIndex, _3DLayers.FG_ClipLayer), _PlayerState)

        ' VB's Or does not short-circuit, so Displays(Me._3DIndex) is read even when the cut
        ' method alone already decides this. The immediate path is taken for Cut, for a
        ' chroma-enabled display, for bNoFade, or while the clip is still initializing.
        If _FGStop2Level = StopClipMethod.Cut Or Displays(Me._3DIndex).EnableChroma Or bNoFade Or state = _PlayerState.Initializing Then
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.stopClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.FG_ClipLayer) ' NBV

        Else

            If frmUI.aborting Then Exit Sub
            ' In the fade path the clip is not stopped and closed. Instead the layer gets a
            ' tile-best-fit resize and a 0.25 crossfade, and IntPtr.Zero is passed as its bitmap.
            frmUI.mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.FG_ClipLayer, _ResizeOptions._TileBestFit, 0)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.FG_ClipLayer, "Crossfade", 0.25)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setBitmap(Me._3DIndex, _3DLayers.FG_ClipLayer, IntPtr.Zero)

        End If

        ' The panel shows a tiled copy of the transparent background, and its source path is
        ' cleared so nothing refers to the stopped clip.
        Me.pnl_NBVprogram.BackgroundImageLayout = ImageLayout.Tile
        Me.pnl_NBVprogram.BackgroundImage = My.Resources.TransparentBG.Clone
        Me.pnl_NBVprogram.BackgroundImageSRC = ""
        Me.pnl_NBVprogram.Update()

        ' A record is only queued when a start time was stored and the source path is not empty.
        ' Clearing the start right after computing the span means a repeated StopFGV does not log
        ' the same play twice.
        If POP_NBVMedia_Start <> Nothing AndAlso POP_NBVMedia_Src <> "" Then
            POP_NBVMedia_End = DateAndTime.Now
            Dim t As TimeSpan = POP_NBVMedia_End.Subtract(POP_NBVMedia_Start)
            POP_NBVMedia_Start = Nothing
            Dim WaitingStarted As DateTime
            ' The worker runs one job at a time. If it is busy, the UI waits and keeps pumping
            ' messages before retrying once, and logs the loss if it is still busy.
            If Not db_FG_bgWorker.IsBusy Then
                If frmUI.aborting Then Exit Sub
                db_FG_bgWorker.RunWorkerAsync(New Object() {POP_NBVMedia_Src, t.TotalSeconds})
            Else
                WaitingStarted = DateAndTime.Now
                ' The wait grows with the display index so displays retry at different times.
                ' Index 0 waits 500 ms, and index 2 waits 500 + 2*500 = 1500 ms. An abort ends the
                ' wait early.
                Do Until DateAndTime.Now >= WaitingStarted.AddMilliseconds(500 + (Me._3DIndex * 500)) Or frmUI.aborting
                    Application.DoEvents()
                Loop

                If Not db_FG_bgWorker.IsBusy Then
                    If frmUI.aborting Then Exit Sub
                    db_FG_bgWorker.RunWorkerAsync(New Object() {POP_NBVMedia_Src, t.TotalSeconds})
                Else
                    LOG.AddMSG("ucPlayCntrl->stopFGV Cannot write to DB IsBusy", True)
                End If

            End If
        End If

        SetLabelText_ThreadSafe(Me.lblClipPositionNBV, "")
        SetLabelText_ThreadSafe(Me.lblClipNameNBV, "")
        Me.lblLoopNBV.Image = Nothing
        Me.cLblMBtn_StopNBV.Visible = False
        Me.cLblMBtn_PlayNBV.Visible = False
        Me.cLblMBtn_PauseNBV.Visible = False

        Me.cLblMBtn_StopNBV.Enabled = True
    End Sub

    Private Sub cLblMBtn_PauseBV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_PauseBV.MouseUp
        PauseBGV()
    End Sub

    ''' <summary>
    ''' Pausing also stops the background playlist timer, so the playlist does not move on to the
    ''' next item while the clip is paused.
    ''' </summary>
    Private Sub PauseBGV()
        If Locked Then Exit Sub
        If BGVPlaylist.RunningPlaylistMode Then
            tmr_BG_ClipPlaylist.Stop()
        End If

        If frmUI.aborting Then Exit Sub
        frmUI.mvp.pauseClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
        Me.cLblMBtn_PauseBV.Visible = False
        Me.cLblMBtn_PlayBV.Visible = True
    End Sub


    Private Sub cLblMBtn_PauseNBV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_PauseNBV.MouseUp
        PauseFGV()
    End Sub

    Private Sub PauseFGV()
        If Locked Then Exit Sub
        If FGVPlaylist.RunningPlaylistMode Then
            tmr_FG_ClipPlaylist.Stop()
        End If

        If frmUI.aborting Then Exit Sub
        frmUI.mvp.pauseClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
        Me.cLblMBtn_PauseNBV.Visible = False
        Me.cLblMBtn_PlayNBV.Visible = True
    End Sub

    Private Sub cLblMBtn_PlayBV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_PlayBV.MouseUp
        PlayBGV()
    End Sub


    ''' <summary>
    ''' Resuming restarts the playlist timer only when the background layer is in playlist mode,
    ''' then plays the clip and swaps the Play button for Pause.
    ''' </summary>
    Private Sub PlayBGV()
        If Locked Then Exit Sub
        If BGVPlaylist.RunningPlaylistMode Then
            tmr_BG_ClipPlaylist.Start()
        End If

        If frmUI.aborting Then Exit Sub
        frmUI.mvp.playClip(Me._3DIndex, _3DLayers.BG_ClipLayer)
        Me.cLblMBtn_PlayBV.Visible = False
        Me.cLblMBtn_PauseBV.Visible = True
    End Sub

    Private Sub cLblMBtn_PlayNBV_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cLblMBtn_PlayNBV.MouseUp
        PlayFGV()
    End Sub

    Private Sub PlayFGV()
        If Locked Then Exit Sub
        If FGVPlaylist.RunningPlaylistMode Then
            tmr_FG_ClipPlaylist.Start()
        End If

        If frmUI.aborting Then Exit Sub
        frmUI.mvp.playClip(Me._3DIndex, _3DLayers.FG_ClipLayer)
        Me.cLblMBtn_PlayNBV.Visible = False
        Me.cLblMBtn_PauseNBV.Visible = True
    End Sub

    Private Sub ClearQueueToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        QueuedSrcPath = ""
    End Sub

#End Region

#Region "Destructor / Init"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the DoWork and RunWorkerCompleted methods
    ''' below attach to these workers.
    ''' </summary>
    Public WithEvents db_BG_bgWorker As BackgroundWorker
    Public WithEvents db_FG_bgWorker As BackgroundWorker

    ''' <summary>
    ''' Holds the settings of one running playlist as plain properties with no checks. Audio
    ''' rendering defaults to True, resize to stretch, timing role to Independant, and the timing
    ''' source channel to -1.
    ''' </summary>
    Private Class clsPlaylist
        Private myPLPath As String = ""
        Private myCurrentPLItem As Integer
        Private myPLCancel As Boolean
        Private myRunningPL As Boolean
        Private myPLLoop As Boolean
        Private myFade As Boolean
        Private bPLRenderAudio As Boolean = True
        Private bPLResize As _ResizeOptions = _ResizeOptions._Stretch
        Private myTimingRole As clsPlayFile2XML.PlaylistTimingRole = clsPlayFile2XML.PlaylistTimingRole.Independant
        Private TimeSRC As Integer = -1
        ''' <summary>
        ''' Public array of the playlist entries; StopFGV sets it to Nothing when leaving foreground
        ''' playlist mode.
        ''' </summary>
        Public PlaylistItems() As clsPlayFile2XML.PlayListItem

        Public Property PlayListSRCPath As String
            Get
                Return myPLPath
            End Get
            Set(ByVal value As String)
                myPLPath = value
            End Set
        End Property

        Public Property CurrentPlayListItem As Integer
            Get
                Return myCurrentPLItem
            End Get
            Set(ByVal value As Integer)
                myCurrentPLItem = value
            End Set
        End Property

        Public Property PlayList_Cancel As Boolean
            Get
                Return myPLCancel
            End Get
            Set(ByVal value As Boolean)
                myPLCancel = value
            End Set
        End Property

        Public Property RunningPlaylistMode As Boolean
            Get
                Return myRunningPL
            End Get
            Set(ByVal value As Boolean)
                myRunningPL = value
            End Set
        End Property

        Public Property LoopPlaylist As Boolean
            Get
                Return myPLLoop
            End Get
            Set(ByVal value As Boolean)
                myPLLoop = value
            End Set
        End Property

        Public Property FadeTransition As Boolean
            Get
                Return myFade
            End Get
            Set(ByVal value As Boolean)
                myFade = value
            End Set
        End Property
        Public Property PlaylistRenderAudio As Boolean
            Get
                Return bPLRenderAudio
            End Get
            Set(ByVal value As Boolean)
                bPLRenderAudio = value
            End Set
        End Property
        Public Property PlaylistResizeMethod As _ResizeOptions
            Get
                Return bPLResize
            End Get
            Set(ByVal value As _ResizeOptions)
                bPLResize = value
            End Set
        End Property
        Public Property TimingRole As clsPlayFile2XML.PlaylistTimingRole
            Get
                Return myTimingRole
            End Get
            Set(ByVal value As clsPlayFile2XML.PlaylistTimingRole)
                myTimingRole = value
            End Set
        End Property
        Public Property TimingSrcChannel As Integer
            Get
                Return TimeSRC
            End Get
            Set(ByVal value As Integer)
                TimeSRC = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Flips Locked. Each of the play, pause and stop methods returns at once while Locked is True.
    ''' </summary>
    Private Sub picLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLock.Click
        If Locked Then
            Locked = False
        Else
            Locked = True
        End If
    End Sub

#End Region

#Region "Database"

    Public Delegate Sub db_AddRecord_del(ByVal ClipName As String, ByVal PlayDuration As Double)

    Public Sub Initialize()
        InitPOP_DB()
    End Sub

    ''' <summary>
    ''' The steps run in order: ensure the database exists, set the connection string, test the
    ''' connection, then create the event table. A failed create or test logs a message and stops,
    ''' leaving later steps undone.
    ''' </summary>
    Public Sub InitPOP_DB()
        If frmUI.aborting Then Exit Sub
        If myDB.DoesDBExist = False Then
            If myDB.CreateDB = False Then
                LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Create default DB failed", True)
                Exit Sub
            End If
        End If
        ' The string is assigned before TestConnection, so the test and all later calls use these
        ' connection settings.
        myDB.ConnectionString = "User id=root;database=launchpad;server=127.0.0.1;password=YOUR_DB_PASSWORD"

        If myDB.TestConnection = False Then
            LOG.AddMSG("uc_PlayCntrl->InitPOP_DB: Connection to DataBase Failed", True)
            Exit Sub
        End If
        ' The table is only checked or created when an event name is set. A blank or all-space
        ' name skips table setup.
        If glob_ProgramSettings.POP_DB_EventName.Trim <> "" Then
            If myDB.DoesTableExist(glob_ProgramSettings.POP_DB_EventName) = False Then
                If frmUI.aborting Then Exit Sub
                myDB.TableMGMNT(glob_ProgramSettings.POP_DB_EventName, True, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on the worker thread through the db_AddRecord_del delegate. A duration below 0 or at
    ''' least 32000 seconds, or a blank name, is logged and dropped.
    ''' </summary>
    Private Sub db_AddRecord(ByVal ClipName As String, ByVal PlayDuration As Double)
        If (PlayDuration < 0) Or (PlayDuration >= 32000) Or (ClipName.Trim = "") Then
            LOG.AddMSG("uc_PlayCntrl->db_AddRecord Duration or Clip Name was invalid. Duration was (" & PlayDuration.ToString & ") ClipName was (" & ClipName.ToString & ")", True)
            Exit Sub
        Else
            ' Only the file name is kept. For "C:\clips\intro.mp4", LastIndexOf gives 8, and
            ' Substring(9, 18 - 8 - 1) returns "intro.mp4". CleanString4Paths runs only when a
            ' backslash was found.
            If ClipName.Contains("\") Then
                Dim bl_start As Integer = ClipName.LastIndexOf("\")
                ClipName = ClipName.Substring(bl_start + 1, ClipName.Length - bl_start - 1)
                ClipName = CleanString4Paths(ClipName)
            End If
        End If

        ' Nothing is written unless myDB reports Working, and no message is logged in that case.
        If myDB.Working = True Then
            myDB.AddRecord(glob_ProgramSettings.POP_DB_EventName, my_Display_Name, ClipName, PlayDuration)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the form instance is Nothing, disposed or aborting, and False only when
    ''' the form exists and is running normally.
    ''' </summary>
    Private Function isFrmUiOk() As Boolean

        If My.Forms.m_frmUI Is Nothing Then Return True
        If frmUI.IsDisposed Then Return True
        If frmUI.aborting Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Checks that the argument is a two-element array of clip name and seconds, then writes the
    ''' record on this worker thread. Every failure sets e.Cancel and an "ERROR:" result; success
    ''' sets an "OK:" result.
    ''' </summary>
    Private Sub db_BG_bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles db_BG_bgWorker.DoWork
        ' check args & add to database

        Dim ARGS() As Object = CType(e.Argument, Object())


        Dim Arg_ClipName As String = ""
        Dim Arg_Dur As Double = 0

        'verify
        'verify.1 is not nothing
        If ARGS Is Nothing Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were passed NULL"
            Exit Sub
        End If

        'verify.2 is ARGS array length = 2
        If ARGS.Length <> 2 Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length = 2"
            Exit Sub
        End If

        'verify.3 arg.0 &.1 were not nothing
        If (ARGS(0) Is Nothing) Or (ARGS(1) Is Nothing) Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING"
            Exit Sub
        End If
        'verify 4. convert arg.0 (CLIPNAME) over to STRING
        Dim bErr As Boolean = False
        Try
            ' CType on an Object uses VB conversion rules, so a value of another type that can be
            ' converted to String is accepted as well.
            Arg_ClipName = CType(ARGS(0), String)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING"
            bErr = True

        End Try
        If bErr Then Exit Sub

        'verify 5. convert Arg.1 (TimeSpan in Seconds) over to DBL
        Arg_Dur = 0
        Try
            Arg_Dur = CType(ARGS(1), Double)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length"
            bErr = True
        End Try

        If bErr Then Exit Sub

        'verified!
        If (Arg_ClipName <> "") And (Arg_Dur > 0) Then
            ' The delegate is called with Invoke on this worker thread, so db_AddRecord and its
            ' database write run off the UI thread.
            Dim delAddRecord As New db_AddRecord_del(AddressOf db_AddRecord)
            delAddRecord.Invoke(Arg_ClipName, Arg_Dur)
            delAddRecord = Nothing

            e.Cancel = False
            e.Result = "OK:ucPlayCntrl->db_BG_bgWorker COMPLETE for " & Me._3DIndex.ToString
        Else
            ' A zero duration is also rejected here. db_AddRecord would accept 0, but only values
            ' above 0 get past this check.
            e.Cancel = True

            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0"
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' After a cancelled run only a generic message is logged, because reading e.Result on a
    ''' cancelled BackgroundWorker result throws. The detailed "ERROR:" text set in DoWork is
    ''' therefore not shown here.
    ''' </summary>
    Private Sub db_BG_bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles db_BG_bgWorker.RunWorkerCompleted
        If e Is Nothing Then Exit Sub
        If e.Cancelled Then
            LOG.AddMSG("ucPlayCntrl->db_BG_bgWorker record was not written for " & Me._3DIndex.ToString, True)
            Exit Sub
        End If

        Dim strResult As String = TryCast(e.Result, String)

        If strResult Is Nothing Then Exit Sub

        ' Only a result that splits into exactly two parts with "ERROR" first is logged. A text
        ' with a further colon, such as "ERROR:a:b", gives three parts and is skipped, and "OK:"
        ' results are never logged.
        Dim Params() As String = strResult.Split(CChar(":"))

        If Params Is Nothing Then
            Exit Sub
        End If

        If Params.Length = 2 Then

            If Params(0) = "ERROR" Then
                LOG.AddMSG(Params(1), True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same checks and write as the background worker's DoWork, for the records StopFGV queues. Its
    ''' "ERROR:" and "OK:" texts name the foreground worker.
    ''' </summary>
    Private Sub db_FG_bgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles db_FG_bgWorker.DoWork

        ' check args & add to database

        Dim ARGS() As Object = CType(e.Argument, Object())


        Dim Arg_ClipName As String = ""
        Dim Arg_Dur As Double = 0

        'verify
        'verify.1 is not nothing
        If ARGS Is Nothing Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS() were passed NULL"
            Exit Sub
        End If

        'verify.2 is ARGS array length = 2
        If ARGS.Length <> 2 Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS() were not length = 2"
            Exit Sub

        End If

        'verify.3 arg.0 &.1 were not nothing
        If (ARGS(0) Is Nothing) Or (ARGS(1) Is Nothing) Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING"
            Exit Sub
        End If

        'verify 4. convert arg.0 (CLIPNAME) over to STRING
        Dim bErr As Boolean = False
        Try
            Arg_ClipName = CType(ARGS(0), String)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING"
            bErr = True

        End Try
        If bErr Then Exit Sub

        'verify 5. convert Arg.1 (TimeSpan in Seconds) over to DBL
        Arg_Dur = 0
        Try
            Arg_Dur = CType(ARGS(1), Double)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to DBL"
            bErr = True
        End Try

        If bErr Then Exit Sub

        'verified!
        If (Arg_ClipName <> "") And (Arg_Dur > 0) Then
            Dim delAddRecord As New db_AddRecord_del(AddressOf db_AddRecord)
            delAddRecord.Invoke(Arg_ClipName, Arg_Dur)
            delAddRecord = Nothing

            e.Cancel = False
            e.Result = "OK:ucPlayCntrl->db_FG_bgworker COMPLETE for " & Me._3DIndex.ToString
        Else
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0"
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Handles completion of the foreground worker in the same way: cancelled runs log a fixed
    ''' message, and only a two-part "ERROR:" result logs its text.
    ''' </summary>
    Private Sub db_FG_bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles db_FG_bgWorker.RunWorkerCompleted
        If e Is Nothing Then Exit Sub
        If e.Cancelled Then
            LOG.AddMSG("ucPlayCntrl->db_FG_bgWorker record was not written for " & Me._3DIndex.ToString, True)
            Exit Sub
        End If

        Dim strResult As String = TryCast(e.Result, String)

        If strResult Is Nothing Then Exit Sub

        Dim Params() As String = strResult.Split(CChar(":"))

        If Params Is Nothing Then
            Exit Sub
        End If

        If Params.Length = 2 Then

            If Params(0) = "ERROR" Then
                LOG.AddMSG(Params(1), True)
            End If

        End If
    End Sub


#End Region

End Class
