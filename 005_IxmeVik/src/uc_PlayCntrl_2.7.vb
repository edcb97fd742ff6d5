' Drives one output's playback panel. Two timers poll the player engine (frmUI.mvp) for the
' background and foreground clip layers. Each tick refreshes that layer's stop and play/pause
' buttons and its remaining-time, file-name and loop labels, then tracks how long each named clip
' has been running and passes finished run times to a BackgroundWorker for that layer. The POP_
' start/source field pairs carry that tracking state between ticks, and they depend on the
' constructor setting them to MinValue and String.Empty. _SendVideoPlaylistSynch handles a
' separate path: for a master-clock playlist it raises MasterPlayListUpdate and queues one sync
' command to each remote TCP client that is not on localhost.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl

#Region "Helpers"
    ''' <summary>
    ''' Maps a layer number to one of four playlists and, only when that playlist is the master
    ''' clock source, announces its current item locally and to remote servers. A negative layer, or
    ''' any value other than the four handled layers, does nothing.
    ''' </summary>
    Private Sub _SendVideoPlaylistSynch(ByVal _layer As Short, Optional ByVal lTimeOnTarget As Long = 0)
        If LOG IsNot Nothing Then _
            LOG.AddMSG("ucPlayCntrl[" & _3DIndex.ToString & "].Layer[" & _layer.ToString & "]->_SendVideoPlaylistSynch: Use TimeOnTarget = " & lTimeOnTarget.ToString, False)

        If _layer >= 0 Then
            Dim myLayer As String = String.Empty
            Dim myTargetPlaylist As clsPlaylist = Nothing
            If _layer = _3DLayers.BG_Bug Then
                myTargetPlaylist = me.BG_BugPlaylist
                myLayer = _3DLayers.BG_Bug.ToString
            ElseIf _layer = _3DLayers.BG_ClipLayer Then
                myTargetPlaylist = Me.BGVPlaylist
                myLayer = _3DLayers.BG_ClipLayer.ToString
            ElseIf _layer = _3DLayers.FG_Bug Then
                myTargetPlaylist = me.FG_BugPlaylist
                myLayer = _3DLayers.FG_Bug.ToString
            ElseIf _layer = _3DLayers.FG_ClipLayer Then
                myTargetPlaylist = me.FGVPlaylist
                myLayer = _3DLayers.FG_ClipLayer.ToString
            End If

            'Make sure we make this Synch checking that this is a Master... playlist
            If myTargetPlaylist Is Nothing Or String.IsNullOrWhiteSpace(myLayer) Then
                Exit Sub
            End If

            If myTargetPlaylist.TimingRole = clsPlayFile2XML.PlaylistTimingRole.MasterClockSource Then
                'OK.
            Else
                Exit Sub
            End If

            Dim myTmpStr As String = String.Empty

            ' The event is raised before the client list is checked, so local subscribers are told
            ' even when no remote client exists.
            RaiseEvent MasterPlayListUpdate(Me._3DIndex, myLayer, myTargetPlaylist.currentPlayListItem, lTimeOnTarget)

            'GOOD: SEND this New method to the list of REMOTE controls.
            If Not glob_lstRemoteServerTCPClients Is Nothing Then
                If glob_lstRemoteServerTCPClients.Count > 0 Then
                    Dim myClipOption As New ucExternalCntrl_TCP.clsRemoteClipOption
                    myClipOption.sTargetSurfaceName = myLayer
                    myClipOption.TargetVariable = myTargetPlaylist.currentPlayListItem
                    myClipOption.TimeOnTargetTicks = lTimeOnTarget

                    Dim myByteCommand() As Byte = Nothing

                    Dim oCmdBuilder As New clsExternalControlProtocolCommandBuilder

                    ' The command is built and UTF-8 encoded once, and the same byte array is
                    ' queued to every eligible client. A blank command leaves myByteCommand as
                    ' Nothing, so nothing is sent.
                    myTmpStr = oCmdBuilder.Build_PLAY_SynchPlaylist(myClipOption)
                    If Not String.IsNullOrWhiteSpace(myTmpStr) Then myByteCommand = System.Text.Encoding.UTF8.GetBytes(myTmpStr)


                    If Not myByteCommand Is Nothing Then
                        For i = 0 To glob_lstRemoteServerTCPClients.Count - 1
                            'obtain the client socket from the callee (the object itself). 
                            If Not glob_lstRemoteServerTCPClients(i) Is Nothing Then
                                ' Clients pointing at this machine (by the literal loopback text)
                                ' or with no address are skipped.
                                If IsThisIpLocalhost(glob_lstRemoteServerTCPClients(i).Server_IPAddress) Then Continue For
                                If glob_lstRemoteServerTCPClients(i).Server_IPAddress.Trim = String.Empty Then Continue For

                                glob_lstRemoteServerTCPClients(i).EnqueueCommand(myByteCommand)
                            End If
                        Next
                    End If
                End If
            End If

        End If

    End Sub

    Private Function IsThisIpLocalhost(ByVal sIP As String) As Boolean
        If sIP Is Nothing Then Return False
        If String.IsNullOrEmpty(sIP.Trim) Then Return False

        If sIP.Trim = "127.0.0.1" Then Return True
        If sIP.Trim.ToLower = "localhost" Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Gives the label its own clone of the image, then disposes the replaced image only after the
    ''' swap. This way the label never holds an image that has already been disposed.
    ''' </summary>
    Private Sub SetLoopImage(ByVal lbl As System.Windows.Forms.Label, ByVal res As Image)
        ' The Using block disposes the image passed in, so callers must hand over an instance they
        ' do not keep.
        Using res
            Dim oldImage As Image = lbl.Image
            lbl.Image = CType(res.Clone(), Image)
            If oldImage IsNot Nothing Then oldImage.Dispose()
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Every field is given a value before InitializeComponent runs. That includes the four
    ''' playlists, the countdown timers and the two database workers.
    ''' </summary>
    Public Sub New()
        LEDLive = New Bulb.LedBulb()
        CurrentMediaType = MediaType.None
        QueuedSrcPath = String.Empty
        LiveSrcPath = String.Empty
        sLastUsedBGBugTransition = "Crossfade"
        sLastUsedFGBugTransition = "Crossfade"
        POP_BGVMedia_Start = DateTime.MinValue
        POP_BGVMedia_Src = String.Empty
        POP_FGVMedia_Start = DateTime.MinValue
        POP_FGVMedia_Src = String.Empty
        POP_Bug_Start = DateTime.MinValue
        POP_Bug_End = DateTime.MinValue
        myDB = New clsDBLogger()
        mySwitcherMode = False
        myLocked = False
        my_Display_Name = ""
        myID_Color = 0
        myOffsetX = 0
        myVideoResizeMethod = VideoResizeOptions.StretchToFit
        myOverlayResizeMethod = OverlayResizeOptions.NoResize
        _BGStop2Level = StopClipMethod.FadeToTransparent
        _FGStop2Level = StopClipMethod.FadeToTransparent
        _LiveSource = Live_Sources.PGM
        BGVPlaylist = New clsPlaylist()
        _PlayListCountdown_BGVideo = New clsCountdownTimer()
        _PlayListCountdown_BGBug = New clsCountdownTimer()
        _PlayListCountdown_FGBug = New clsCountdownTimer()
        _PlayListCountdown_FGVideo = New clsCountdownTimer()
        _PlayListCountdown_Audio = New clsCountdownTimer()
        _DefaultPauseTimeMS = 5000
        FGVPlaylist = New clsPlaylist()
        FGVTransitionName = "Crossfade"
        FGVTransitionCurve = "InCubic"
        FGVTransitionDuration = 0.5
        BG_BugPlaylist = New clsPlaylist()
        BG_BugTransitionName = "Crossfade"
        BG_BugTransitionCurve = "InCubic"
        BG_BugTransitionDuration = 0.5
        FG_BugPlaylist = New clsPlaylist()
        FG_BugTransitionName = "Crossfade"
        FG_BugTransitionCurve = "InCubic"
        FG_BugTransitionDuration = 0.5
        _BackgroundRunningName = String.Empty
        _ForegroundRunningName = String.Empty
        _ForegroundGfxTemplate = New clsGFXTemplate()
        _BackgroundGfxTemplate = New clsGFXTemplate()
        bBusyDrawingFG = False
        bBusyDrawingBG = False
        db_BG_bgWorker = New BackgroundWorker()
        db_FG_bgWorker = New BackgroundWorker()

        InitializeComponent()

        ' Both workers are set to report progress and accept cancellation. POP_DB_RecordRunTime
        ' checks CancellationPending before starting work.
        If db_BG_bgWorker IsNot Nothing Then
            db_BG_bgWorker.WorkerReportsProgress = True
            db_BG_bgWorker.WorkerSupportsCancellation = True
        End If
        If db_FG_bgWorker IsNot Nothing Then
            db_FG_bgWorker.WorkerReportsProgress = True
            db_FG_bgWorker.WorkerSupportsCancellation = True
        End If

        ' Alpha 50 on a dark gray gives the position label a mostly transparent dark backing.
        lblClipPositionBV.BackColor = Color.FromArgb(50, 32, 32, 32)
    End Sub

    Private Sub uc_PlayCntrl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The live LED exists only on the two PRO LaunchPad models. It takes the placeholder
        ' picture box's location and size, joins gbox_Live, and starts off. On other models the
        ' whole group box is hidden.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
            LEDLive.Location = pic_liveLED.Location
            LEDLive.Size = pic_liveLED.Size
            LEDLive.Color = Color.LightGreen
            gbox_Live.Controls.Add(LEDLive)
            LEDLive.On = False
        Else
            gbox_Live.Visible = False
        End If

        PlayListCountDownTimers_SETUP()
    End Sub

    Private Sub SetLabelOpacity()
        ' Keeps each label's current RGB and replaces only its alpha with 25.
        lblClipPositionBV.BackColor = Color.FromArgb(25, lblClipPositionBV.BackColor)
        lblClipPositionNBV.BackColor = Color.FromArgb(25, lblClipPositionNBV.BackColor)
    End Sub

    ''' <summary>
    ''' Called off the UI thread, it re-queues itself through BeginInvoke and returns at once
    ''' without waiting. Any exception from BeginInvoke is swallowed, so that update is simply lost.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal Label As System.Windows.Forms.Label, ByVal text As String)
        If Label IsNot Nothing Then
            If Label.InvokeRequired Then
                Dim myDelegate As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
                Try
                    Me.BeginInvoke(myDelegate, New Object() {Label, text})
                Catch ex As Exception
                End Try
            Else
                Label.Text = text
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped while processing so a tick cannot re-enter. That matters because
    ''' POP_DB_RecordRunTime can pump messages with Application.DoEvents for up to 500 ms.
    ''' </summary>
    Private Sub tmr_BG_ClipProperties_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrBGClipProperties.Tick
        tmrBGClipProperties.Enabled = False
        Process_BG_VideoProperties()
        tmrBGClipProperties.Enabled = True
    End Sub

    ''' <summary>
    ''' Each engine call is guarded by an aborting check. A failure reading the clip name logs the
    ''' error and returns before any button, label or run-time record changes.
    ''' </summary>
    Private Sub Process_BG_VideoProperties()
        If My.Forms.frmUI.aborting() Then Exit Sub
        If My.Forms.frmUI.aborting() Then Exit Sub

        ' The engine is asked to advance its status before the current status is read, so myState
        ' reflects this poll.
        My.Forms.frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)
        If My.Forms.frmUI.aborting() Then Exit Sub

        Dim myState As _PlayerState = CType(My.Forms.frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.BG_ClipLayer), _PlayerState)

        _BackgroundRunningName = String.Empty
        Dim bError As Boolean = False
        Try
            _BackgroundRunningName = My.Forms.frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_ClipLayer)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error:" & ex.Message.ToString, True)
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error", True)
            End If
            bError = True
        End Try
        If bError Then Exit Sub

        ' A "__BITMAP__" clip, matched case-insensitively, is stopped and closed on the engine. It
        ' is then treated as no clip.
        If _BackgroundRunningName IsNot Nothing AndAlso _BackgroundRunningName.ToUpper = "__BITMAP__" Then
            My.Forms.frmUI.mvp.stopClip(_3DIndex, _3DLayers.BG_ClipLayer)
            My.Forms.frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_ClipLayer)
        End If

        ' Comparing a String to Nothing with = in VB is also True for an empty string. So Nothing,
        ' "" and exact "__BITMAP__" all become String.Empty. A lower-case variant is not cleared
        ' here, but the check below still sends it to the stopped branch.
        If _BackgroundRunningName = Nothing Or _BackgroundRunningName = "__BITMAP__" Then
            _BackgroundRunningName = String.Empty
        End If

        GrabThumb4Panel(_3DLayers.BG_ClipLayer, _BackgroundRunningName)

        ' "NOTSET" and bitmap names count as no clip. That path clears the buttons and closes any
        ' open run-time record.
        If _BackgroundRunningName.Trim <> "" And _BackgroundRunningName.Trim.ToUpper <> "NOTSET" And _BackgroundRunningName.Trim.ToUpper <> "__BITMAP__" Then
            ' ClipError is shown the same as stopped. A state not listed leaves the buttons as
            ' they are, but the run-time record is still updated.
            Select Case myState
                Case _PlayerState.Running
                    SetBGButtons_Running(_BackgroundRunningName)
                Case _PlayerState.Paused
                    SetBGButtons_Paused(_BackgroundRunningName)
                Case _PlayerState.Dimentioned, _PlayerState.Uninitialized, _PlayerState.Stopped
                    SetBGButtons_Stopped()
                Case _PlayerState.ClipError
                    SetBGButtons_Stopped()
            End Select
            UpdateDB_BGV(_BackgroundRunningName)
        Else
            SetBGButtons_Stopped()
            UpdateDB_BGV("")
        End If
    End Sub

    ''' <summary>
    ''' Rounds the value to whole seconds with CLng, then formats it as MM:SS with a leading "-"
    ''' when negative. Examples: 125.6 becomes 126, giving "02:06". -65 gives minutes -1 and seconds
    ''' -5, shown as "-01:05". -30 gets its sign from the seconds alone, giving "-00:30". D2 is only
    ''' a minimum width, so 6000 seconds gives "100:00".
    ''' </summary>
    Private Function SecondsToTimeFormat(ByVal iTotalSeconds As Object) As String
        Dim iMinutes, iSeconds As Integer
        Dim bNegative As Boolean = False
        Dim lTotalSeconds As Long = CLng(iTotalSeconds)

        ' \ truncates toward zero and Mod keeps the dividend's sign. That is why each part is made
        ' positive separately.
        iMinutes = lTotalSeconds \ 60
        If iMinutes < 0 Then
            bNegative = True
            iMinutes = iMinutes * -1
        End If

        iSeconds = lTotalSeconds Mod 60
        If iSeconds < 0 Then
            bNegative = True
            iSeconds = iSeconds * -1
        End If

        Dim sSign As String = ""
        If bNegative Then sSign = "-"

        Return sSign & String.Format("{0:D2}:{1:D2}", iMinutes, iSeconds)
    End Function

    ''' <summary>
    ''' Returns the remaining time, not the elapsed time. If aborting, it returns "". A negative
    ''' position gives "-/-". Example: duration 90.0 and position 30.4 leave 59.6, shown as "01:00".
    ''' </summary>
    Private Function GetBGClipPosition() As String
        Dim sResult As String = ""
        Dim dPosition As Double = -1

        If My.Forms.frmUI.aborting() Then
            sResult = ""
            Return sResult
        End If

        dPosition = My.Forms.frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.BG_ClipLayer, True)
        If dPosition < 0 Then
            sResult = "-/-"
        Else
            Dim dDuration As Double = -1
            If My.Forms.frmUI.aborting() Then
                sResult = ""
                Return sResult
            End If
            dDuration = My.Forms.frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.BG_ClipLayer, True)
            ' A negative duration is clamped to 0. When position exceeds duration, remaining stays
            ' 0 and shows "00:00", so a negative value never reaches the formatter from here.
            If dDuration < 0 Then dDuration = 0

            Dim dRemaining As Double = 0
            If dDuration >= dPosition Then dRemaining = dDuration - dPosition

            If dRemaining >= 0 Then sResult = SecondsToTimeFormat(dRemaining)
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Shows Stop and Pause, meaning the clip can be paused from here. Also fills the remaining
    ''' time, the bare file name and the loop icon.
    ''' </summary>
    Private Sub SetBGButtons_Running(ByVal sFilePath As String)
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition())

        lblClipNameBV.Visible = True
        Dim sFileName As String = String.Empty
        Dim iLoops As Integer
        Try
            ' Path.GetFileName can throw on invalid path characters. In that case the name label
            ' is cleared instead.
            sFileName = System.IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sFileName = String.Empty
        End Try
        SetLabelText_ThreadSafe(lblClipNameBV, sFileName)

        lblLoopBV.Visible = True
        ' -255 is a sentinel. If aborting, or if the engine itself returns -255, the method leaves
        ' and the loop label keeps its previous image.
        iLoops = -255
        If My.Forms.frmUI.aborting() Then Exit Sub
        iLoops = My.Forms.frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)
        If iLoops = -255 Then Exit Sub

        ' A loop count of 0 shows the mobius32 image and any other count shows x1_32. Resource or
        ' clone failures are ignored.
        If iLoops = 0 Then
            Try
                SetLoopImage(lblLoopBV, My.Resources.mobius32)
            Catch ex As Exception
            End Try
        Else
            Try
                SetLoopImage(lblLoopBV, My.Resources.x1_32)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same as the running variant except the second button becomes Play, so a paused clip can be
    ''' resumed.
    ''' </summary>
    Private Sub SetBGButtons_Paused(ByVal sFilePath As String)
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton

        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition())

        lblClipNameBV.Visible = True
        Dim sFileName As String = String.Empty
        Dim iLoops As Integer
        Try
            sFileName = System.IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sFileName = String.Empty
        End Try
        SetLabelText_ThreadSafe(lblClipNameBV, sFileName)

        lblLoopBV.Visible = True
        iLoops = -255
        If My.Forms.frmUI.aborting() Then Exit Sub
        iLoops = My.Forms.frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)
        If iLoops = -255 Then Exit Sub

        If iLoops = 0 Then
            Try
                SetLoopImage(lblLoopBV, My.Resources.mobius32)
            Catch ex As Exception
            End Try
        Else
            Try
                SetLoopImage(lblLoopBV, My.Resources.x1_32)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both buttons get type None. The labels are emptied, hidden and invalidated so the stale text
    ''' does not stay painted.
    ''' </summary>
    Private Sub SetBGButtons_Stopped()
        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.None
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.None

        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        lblClipPositionBV.Visible = False
        lblClipPositionBV.Invalidate()

        SetLabelText_ThreadSafe(lblClipNameBV, "")
        lblClipNameBV.Visible = False
        lblClipNameBV.Invalidate()

        ' The loop image reference is dropped directly here, not through SetLoopImage.
        lblLoopBV.Image = Nothing
        lblLoopBV.Visible = False
    End Sub

    ''' <summary>
    ''' This tracks one open run-time record per layer, comparing names trimmed and
    ''' case-insensitively. An empty name closes any open record. A different name closes the open
    ''' record and starts the new one at once; a record the busy worker could not take stays open. The
    ''' same name does nothing.
    ''' </summary>
    Private Sub UpdateDB_BGV(ByVal RunningName As String)
        If RunningName.Trim = "" Then
            If POP_BGVMedia_Start <> DateTime.MinValue And POP_BGVMedia_Src <> "" Then
                ' The result is ignored on this path, so the open record is cleared even if the
                ' busy worker refused it.
                POP_DB_RecordRunTime(_3DLayers.BG_ClipLayer, POP_BGVMedia_Start, POP_BGVMedia_Src)
                POP_BGVMedia_Start = DateTime.MinValue
                POP_BGVMedia_Src = ""
            End If
        ElseIf POP_BGVMedia_Src.Trim.ToLower <> RunningName.Trim.ToLower Then
            If POP_BGVMedia_Start <> DateTime.MinValue And POP_BGVMedia_Src <> "" Then
                ' When the record is refused, the old start and source are kept. The next tick
                ' tries again, and the time recorded then runs up to that later attempt.
                If Not POP_DB_RecordRunTime(_3DLayers.BG_ClipLayer, POP_BGVMedia_Start, POP_BGVMedia_Src) Then Exit Sub
                ' The new clip's start is sampled after the old record is sent, so the two
                ' intervals do not overlap.
                POP_BGVMedia_Start = Now
                POP_BGVMedia_Src = RunningName
            Else
                POP_BGVMedia_Src = RunningName
                POP_BGVMedia_Start = Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' The run time is measured when this is called, before any wait. Example: a start of 10:00:00
    ''' and a call at 10:02:30 send 150 seconds. The worker receives an Object array holding the
    ''' name and TotalSeconds as a Double.
    ''' </summary>
    Private Function POP_DB_RecordRunTime(ByVal Layer As _3DLayers, ByVal dStartingDateTime As DateTime, ByVal sMediaName As String) As Boolean
        Dim tsRunTime As TimeSpan
        Dim dNow As DateTime = Now
        tsRunTime = dNow.Subtract(dStartingDateTime)

        ' Returns False only when the chosen worker is still busy after the wait. A pending
        ' cancellation, aborting, or a layer other than the two clip layers all return True, even
        ' though no work was started.
        If Layer = _3DLayers.FG_ClipLayer Then
            If Not db_FG_bgWorker.CancellationPending Then
                If Not db_FG_bgWorker.IsBusy Then
                    If Not My.Forms.frmUI.aborting() Then
                        db_FG_bgWorker.RunWorkerAsync(New Object() {sMediaName, tsRunTime.TotalSeconds})
                    End If
                Else
                    ' If the worker is busy, messages are pumped for up to 500 ms, or until
                    ' aborting, and then one more attempt is made. If it is still busy, this is
                    ' logged and False is returned. A pending cancellation drops the record
                    ' without a log entry.
                    Dim dWaitStart As DateTime = Now
                    Do Until Now >= dWaitStart.AddMilliseconds(500) Or My.Forms.frmUI.aborting()
                        Application.DoEvents()
                    Loop
                    If Not db_FG_bgWorker.CancellationPending AndAlso Not db_FG_bgWorker.IsBusy AndAlso Not My.Forms.frmUI.aborting() Then
                        db_FG_bgWorker.RunWorkerAsync(New Object() {sMediaName, tsRunTime.TotalSeconds})
                    ElseIf db_FG_bgWorker.IsBusy Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPlaycntrl->ProcessFGVideo 1 -> Cannot write to DB. IsBusy", True)
                        Return False
                    End If
                End If
            End If
        ElseIf Layer = _3DLayers.BG_ClipLayer Then
            If Not db_BG_bgWorker.CancellationPending Then
                If Not db_BG_bgWorker.IsBusy Then
                    If Not My.Forms.frmUI.aborting() Then
                        db_BG_bgWorker.RunWorkerAsync(New Object() {sMediaName, tsRunTime.TotalSeconds})
                    End If
                Else
                    ' Same wait-and-retry-once rule as the FG branch above. A busy BG worker after
                    ' 500 ms returns False.
                    Dim dWaitStart As DateTime = Now
                    Do Until Now >= dWaitStart.AddMilliseconds(500) Or My.Forms.frmUI.aborting()
                        Application.DoEvents()
                    Loop
                    If Not db_BG_bgWorker.CancellationPending AndAlso Not db_BG_bgWorker.IsBusy AndAlso Not My.Forms.frmUI.aborting() Then
                        db_BG_bgWorker.RunWorkerAsync(New Object() {sMediaName, tsRunTime.TotalSeconds})
                    ElseIf db_BG_bgWorker.IsBusy Then
                        If LOG IsNot Nothing Then LOG.AddMSG("ucPlaycntrl->ProcessBGVideo 1 -> Cannot write to DB. IsBusy", True)
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stopped during processing for the same re-entry reason as the background timer.
    ''' </summary>
    Private Sub tmr_FG_ClipProperties_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrFGClipProperties.Tick
        tmrFGClipProperties.Enabled = False
        Process_FG_VideoProperties()
        tmrFGClipProperties.Enabled = True
    End Sub

    ''' <summary>
    ''' Mirrors the background routine for the foreground clip layer, with one extra aborting check
    ''' placed inside the Try around the name read.
    ''' </summary>
    Private Sub Process_FG_VideoProperties()
        If My.Forms.frmUI.aborting() Then Exit Sub

        My.Forms.frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)
        If My.Forms.frmUI.aborting() Then Exit Sub

        Dim myState As _PlayerState = CType(My.Forms.frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_ClipLayer), _PlayerState)

        _ForegroundRunningName = String.Empty
        Dim bError As Boolean = False
        Try
            If My.Forms.frmUI.aborting() Then Exit Sub
            _ForegroundRunningName = My.Forms.frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_ClipLayer)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->FG->getClipName Error:" & ex.Message.ToString, True)
            Else
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->FG->getClipName Error", True)
            End If
            bError = True
        End Try
        If bError Then Exit Sub

        ' Stops and closes a foreground "__BITMAP__" clip on the engine before it is treated as no
        ' clip.
        If _ForegroundRunningName IsNot Nothing AndAlso _ForegroundRunningName.ToUpper = "__BITMAP__" Then
            My.Forms.frmUI.mvp.stopClip(_3DIndex, _3DLayers.FG_ClipLayer)
            My.Forms.frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_ClipLayer)
        End If

        ' New String("") is just an empty string. Nothing, empty and exact "__BITMAP__" end up as
        ' String.Empty before the thumbnail is grabbed.
        If _ForegroundRunningName = Nothing Or _ForegroundRunningName = "__BITMAP__" Then
            _ForegroundRunningName = New String("")
        End If

        GrabThumb4Panel(_3DLayers.FG_ClipLayer, _ForegroundRunningName)

        ' Same rules as the background layer: empty, "NOTSET" or bitmap names take the stopped
        ' path and close any open foreground record.
        If _ForegroundRunningName.Trim <> "" And _ForegroundRunningName.Trim.ToUpper <> "NOTSET" And _ForegroundRunningName.Trim.ToUpper <> "__BITMAP__" Then
            Select Case myState
                Case _PlayerState.Running
                    SetFGButtons_Running(_ForegroundRunningName)
                Case _PlayerState.Paused
                    SetFGButtons_Paused(_ForegroundRunningName)
                Case _PlayerState.Dimentioned, _PlayerState.Uninitialized, _PlayerState.Stopped
                    SetFGButtons_Stopped()
                Case _PlayerState.ClipError
                    SetFGButtons_Stopped()
            End Select
            ' Passes the running name on so the foreground run-time record can be kept, using the
            ' FG worker in POP_DB_RecordRunTime.
            UpdateDB_FGV(_ForegroundRunningName)
        Else
            SetFGButtons_Stopped()
            UpdateDB_FGV("")
        End If
    End Sub

    ''' <summary>
    ''' Same remaining-time rules as the background version: "" while aborting, "-/-" for a negative
    ''' position, and 0 when position passes duration.
    ''' </summary>
    Private Function GetFGClipPosition() As String
        Dim sResult As String = ""
        Dim dPosition As Double = -1

        If My.Forms.frmUI.aborting() Then
            sResult = ""
            Return sResult
        End If

        dPosition = My.Forms.frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.FG_ClipLayer, True)
        If dPosition < 0 Then
            sResult = "-/-"
        Else
            Dim dDuration As Double = -1
            If My.Forms.frmUI.aborting() Then
                sResult = ""
                Return sResult
            End If
            dDuration = My.Forms.frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.FG_ClipLayer, True)
            If dDuration < 0 Then dDuration = 0

            Dim dRemaining As Double = 0
            If dDuration >= dPosition Then dRemaining = dDuration - dPosition

            If dRemaining >= 0 Then sResult = SecondsToTimeFormat(dRemaining)
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Foreground counterpart of the background running setup. It drives the NBV buttons and labels
    ''' from the FG clip layer.
    ''' </summary>
    Private Sub SetFGButtons_Running(ByVal sFilePath As String)
        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition())

        lblClipNameNBV.Visible = True
        Dim sFileName As String = String.Empty
        Dim iLoops As Integer
        Try
            sFileName = System.IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sFileName = String.Empty
        End Try
        SetLabelText_ThreadSafe(lblClipNameNBV, sFileName)

        lblLoopNBV.Visible = True
        ' The same -255 sentinel applies. An abort or a -255 reply leaves the foreground loop icon
        ' unchanged.
        iLoops = -255
        If My.Forms.frmUI.aborting() Then Exit Sub
        iLoops = My.Forms.frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)
        If iLoops = -255 Then Exit Sub

        ' A count of 0 shows mobius32 and anything else shows x1_32. Image failures are ignored,
        ' so the label keeps its old icon.
        If iLoops = 0 Then
            Try
                SetLoopImage(lblLoopNBV, My.Resources.mobius32)
            Catch ex As Exception
            End Try
        Else
            Try
                SetLoopImage(lblLoopNBV, My.Resources.x1_32)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
