' Polls the background and foreground playout layers of one channel on separate timers and mirrors
' each layer into its own labels and media buttons, while timing how long each clip ran. Each tick
' asks frmUI.mvp for the layer's next status, current state and file name, stops and closes a
' bitmap item, refreshes the thumbnail through GrabThumb4Panel, then picks the running, paused or
' stopped layout. UpdateDB_BGV and UpdateDB_FGV keep a start time and name for their layer between
' ticks. When that name changes or empties, they pass the finished run to POP_DB_RecordRunTime,
' which starts that layer's BackgroundWorker. Most player calls are skipped once frmUI.aborting is
' set.
Imports System.ComponentModel
Imports Bulb

Partial Public Class uc_PlayCntrl
    Inherits UserControl

    Public Sub New()
        InitializeComponent()

        ' Field initializers have already created both workers by the time this body runs.
        ' Progress reporting and cancellation are switched on for each of them.
        If db_BG_bgWorker IsNot Nothing Then
            db_BG_bgWorker.WorkerReportsProgress = True
            db_BG_bgWorker.WorkerSupportsCancellation = True
        End If

        If db_FG_bgWorker IsNot Nothing Then
            db_FG_bgWorker.WorkerReportsProgress = True
            db_FG_bgWorker.WorkerSupportsCancellation = True
        End If

        ' Alpha 50 over dark gray gives the background position label a semi-transparent backing;
        ' SetLabelOpacity later uses alpha 25 instead.
        lblClipPositionBV.BackColor = Color.FromArgb(50, 32, 32, 32)
    End Sub

    Private Sub uc_PlayCntrl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The LED is shown only for the PRO_3G and PRO_4k LaunchPad models; every other model
        ' hides the whole live group box.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k Then
            ' LEDLive takes over pic_liveLED's bounds so it sits where that picture is, and it
            ' starts switched off.
            LEDLive.Location = pic_liveLED.Location
            LEDLive.Size = pic_liveLED.Size
            LEDLive.Color = Color.LightGreen
            gbox_Live.Controls.Add(LEDLive)
            LEDLive.On = False
        Else
            gbox_Live.Visible = False
        End If
    End Sub

#Region "Backgroud Properties - [BG_Properties]"

    Private Sub SetLabelOpacity()
        ' Color.FromArgb(alpha, baseColor) keeps each label's RGB and replaces only the alpha; the
        ' constructor's (50,32,32,32) becomes (25,32,32,32).
        lblClipPositionBV.BackColor = Color.FromArgb(25, lblClipPositionBV.BackColor)
        lblClipPositionNBV.BackColor = Color.FromArgb(25, lblClipPositionNBV.BackColor)

    End Sub

    ''' <summary>
    ''' Null labels are ignored. Off the UI thread, the call re-queues itself through BeginInvoke on
    ''' this control and returns at once, so the text appears later. An exception from BeginInvoke,
    ''' such as when the control's handle isn't created yet, is dropped and that update is lost.
    ''' </summary>
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
        If Label IsNot Nothing Then
            If Label.InvokeRequired Then
                Dim d As SetLabelText_Delegate = New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
                Try
                    Me.BeginInvoke(d, New Object() {Label, text})
                Catch ex As Exception
                End Try
            Else
                Label.Text = text
            End If
        End If
    End Sub

    Private Sub tmr_BG_ClipProperties_Tick(sender As Object, e As EventArgs) Handles tmrBGClipProperties.Tick
        ' The timer stays off while the layer is processed because POP_DB_RecordRunTime can pump
        ' messages with Application.DoEvents, and a nested tick would run this layer's update
        ' inside itself. It resumes only after processing returns.
        tmrBGClipProperties.Enabled = False
        Process_BG_VideoProperties()
        tmrBGClipProperties.Enabled = True
    End Sub

    ''' <summary>
    ''' One polling pass for the background layer. A failure while reading the file name is logged
    ''' and ends the pass without touching the buttons or the run record, so the previous display
    ''' stays until the next tick.
    ''' </summary>
    Private Sub Process_BG_VideoProperties()
        Dim sClip As String

        If frmUI.aborting = False Then

            ' On both layers, getNextClipStatus is called before getCurrentClipStatus on every
            ' pass.
            If frmUI.aborting = False Then frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)

            If frmUI.aborting = False Then


                Dim PlayerState As _PlayerState = frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.BG_ClipLayer)

                ' "NOTSET" is one of the values the filter further down treats as no clip.
                sClip = "NOTSET"
                Dim bErrorCatch As Boolean = False
                Try
                    sClip = frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.BG_ClipLayer)
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error:" & ex.Message.ToString(), True)
                    Else
                        LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error", True)
                    End If
                    bErrorCatch = True
                End Try

                If bErrorCatch = False Then

                    'Dealing with a bitmap

                    If sClip IsNot Nothing AndAlso sClip.ToUpper = "__BITMAP__" Then

                        ' A bitmap item, named "__BITMAP__" in any case, is stopped and closed on
                        ' the layer, so it never counts as a running clip.
                        frmUI.mvp.stopClip(_3DIndex, _3DLayers.BG_ClipLayer)

                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.BG_ClipLayer)

                    End If

                    ' In VB, comparing a string to Nothing is also True for "". Nothing, "" and
                    ' exact-case "__BITMAP__" all become String.Empty here, which keeps the Trim
                    ' calls below from meeting Nothing.
                    If sClip = Nothing Or sClip = "__BITMAP__" Then
                        sClip = String.Empty
                    End If

                    ' The thumbnail panel is refreshed on every successful pass, with the empty
                    ' name when nothing plays.
                    GrabThumb4Panel(_3DLayers.BG_ClipLayer, sClip)

                    ' Only a real file name reaches the state switch and run tracking. Anything
                    ' else gets the stopped layout and closes any tracked run.
                    If (sClip.Trim <> "" And sClip.Trim.ToUpper <> "NOTSET" And sClip.Trim.ToUpper <> "__BITMAP__") Then


                        ' ClipError, Stopped, Uninitialized and Dimentioned all get the stopped
                        ' layout. A state not listed leaves the buttons and labels as they were,
                        ' though run tracking still goes on.
                        Select Case PlayerState

                            Case _PlayerState.Running
                                SetBGButtons_Running(sClip)

                            Case _PlayerState.Paused
                                SetBGButtons_Paused(sClip)

                            Case _PlayerState.Stopped, _PlayerState.Uninitialized, _PlayerState.Dimentioned
                                SetBGButtons_Stopped()

                            Case _PlayerState.ClipError
                                SetBGButtons_Stopped()

                        End Select

                        'Update last Scheduled_Activity for live clips

                        UpdateDB_BGV(RunningName:=sClip)

                    Else
                        SetBGButtons_Stopped()
                        UpdateDB_BGV(RunningName:="")
                    End If

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Example: 125.7 goes through CInt to 126; 126 \ 60 = 2 and 126 Mod 60 = 6, giving "02:06".
    ''' VB's \ and Mod truncate toward zero, so -65 gives -1 and -5, both made positive, for
    ''' "-01:05". -30 gives 0 minutes, and the sign is caught from the seconds part, for "-00:30".
    ''' </summary>
    Private Function SecondsToTimeFormat(iTotalSeconds) As String
        Dim minutes As String = String.Empty
        Dim iMinutes As Integer
        Dim secondsLeftOver As Integer
        Dim bNegative As Boolean = False
        Dim iWholeSeconds As Integer = CInt(iTotalSeconds)


        iMinutes = iWholeSeconds \ 60

        If iMinutes < 0 Then
            bNegative = True
            iMinutes = iMinutes * -1
        End If

        secondsLeftOver = iWholeSeconds Mod 60

        If secondsLeftOver < 0 Then
            bNegative = True
            secondsLeftOver = secondsLeftOver * -1
        End If

        Dim sNeg As String = ""
        If bNegative = True Then
            sNeg = "-"
        End If

        Return sNeg & String.Format("{0:D2}:{1:D2}", iMinutes, secondsLeftOver)

    End Function

    ''' <summary>
    ''' Returns the time remaining, not the time elapsed. It gives "" when aborting, "-/-" when the
    ''' position is below zero, and otherwise duration minus position. Example: position 12.4 and
    ''' duration 75.0 leave 62.6, which rounds to 63 and reads "01:03".
    ''' </summary>
    Private Function GetBGClipPosition() As String

        Dim sClipPosition As String = ""

        Dim dblClipPosition As Double = -1

        If frmUI.aborting = True Then
            sClipPosition = ""
            Return sClipPosition
        End If


        dblClipPosition = frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.BG_ClipLayer, True)

        If dblClipPosition >= 0 Then
            'clip position message
            Dim sClipPos As String = String.Format("{0,3:f3}", dblClipPosition)
        End If

        If dblClipPosition < 0 Then
            sClipPosition = "-/-"
        Else
            Dim dblDuration As Double = -1
            'duration message
            If frmUI.aborting = True Then
                sClipPosition = ""
                Return sClipPosition
            End If

            dblDuration = frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.BG_ClipLayer, True)
            ' A negative duration counts as 0. When the duration is below the position, the
            ' remaining time stays 0, so the label reads "00:00" rather than a negative count.
            If dblDuration < 0 Then dblDuration = 0

            Dim dblRemainingTime As Double = 0

            If (dblDuration >= dblClipPosition) Then
                dblRemainingTime = dblDuration - dblClipPosition
            End If

            If dblRemainingTime >= 0 Then
                sClipPosition = SecondsToTimeFormat(dblRemainingTime)
            End If

        End If


        Return sClipPosition

    End Function

    ''' <summary>
    ''' The running layout shows the stop and pause buttons; the paused layout differs only by
    ''' showing the play button. GetBGClipPosition is evaluated on the calling thread before the
    ''' thread-safe setter is entered.
    ''' </summary>
    Private Sub SetBGButtons_Running(sFilePath As String)

        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition)

        lblClipNameBV.Visible = True
        Dim sClipName As String = String.Empty
        Try
            ' GetFileName strips the folder. If it throws on an unusable path, the label is left
            ' blank instead of failing the pass.
            sClipName = IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sClipName = String.Empty
        End Try

        SetLabelText_ThreadSafe(lblClipNameBV, sClipName)

        lblLoopBV.Visible = True
        Dim iloops As Integer = -255
        ' When aborting, the sub ends after the labels are made visible but before the player is
        ' asked for loops, so the loop label keeps its previous picture.
        If frmUI.aborting = True Then Exit Sub
        iloops = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)

        ' -255 is the local marker for "not read". Only when getClipNumLoops returns that exact
        ' value is the image left unchanged. A count of 0 shows mobius32 and any other count shows
        ' x1_32. Errors while loading or swapping the image are caught and discarded.
        If iloops <> -255 Then
            If iloops = 0 Then
                Try
                    SetLoopImage(lblLoopBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            Else
                Try
                    SetLoopImage(lblLoopBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' The label receives a clone, and the passed image is then disposed, so callers must not use
    ''' the argument afterwards. The previous image is disposed only after the swap, so the label
    ''' never holds a disposed image.
    ''' </summary>
    Private Sub SetLoopImage(ByVal lbl As Label, ByVal res As Image)
        Dim oldImage As Image = lbl.Image
        lbl.Image = CType(res.Clone, Image)
        res.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub SetBGButtons_Paused(sFilePath As String)

        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton

        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition)

        lblClipNameBV.Visible = True
        Dim sClipName As String = String.Empty
        Try
            sClipName = IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sClipName = String.Empty
        End Try

        SetLabelText_ThreadSafe(lblClipNameBV, sClipName)

        lblLoopBV.Visible = True
        Dim iloops As Integer = -255
        If frmUI.aborting = True Then Exit Sub
        iloops = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.BG_ClipLayer)

        If iloops <> -255 Then
            If iloops = 0 Then
                Try
                    SetLoopImage(lblLoopBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            Else
                Try
                    SetLoopImage(lblLoopBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Text is cleared through the thread-safe setter. Visible, Invalidate and Image are set
    ''' directly, so this layout, like the others, expects the UI thread that the timer tick
    ''' provides.
    ''' </summary>
    Private Sub SetBGButtons_Stopped()

        cLblMBtn_StopBV.ButtonType = cLblMediaButton.MediaButtonType.None  ' Do Not want the stop button showing when no BG is present
        cLblMBtn_PlayPauseBV.ButtonType = cLblMediaButton.MediaButtonType.None
        SetLabelText_ThreadSafe(lblClipPositionBV, "")
        lblClipPositionBV.Visible = False
        lblClipPositionBV.Invalidate()
        SetLabelText_ThreadSafe(lblClipNameBV, "")
        lblClipNameBV.Visible = False
        lblClipNameBV.Invalidate()

        lblLoopBV.Image = Nothing
        lblLoopBV.Visible = False


    End Sub

    ''' <summary>
    ''' Run tracking for the background layer. Example: when "a.mp4" first appears, the name and a
    ''' start of Now are stored; the same name on later ticks changes nothing. When "b.mp4" appears,
    ''' a's run is recorded and b is timed from now. When the name empties, b's run is recorded and
    ''' the state resets to Date.MinValue and "".
    ''' </summary>
    Private Sub UpdateDB_BGV(RunningName As String)


        If RunningName.Trim = "" Then
            'If Previous was running and now gone then mark end time
            If (POP_BGVMedia_Start <> Date.MinValue And POP_BGVMedia_Src <> "") Then
                POP_DB_RecordRunTime(_3DLayers.BG_ClipLayer, POP_BGVMedia_Start, POP_BGVMedia_Src)
                POP_BGVMedia_Start = Date.MinValue
                POP_BGVMedia_Src = ""
            End If
        Else
            ' Comparison is trimmed and case-insensitive. When a different clip replaces a tracked
            ' one, this pass records the old run and starts tracking the new clip at once.
            If POP_BGVMedia_Src.Trim.ToLower <> RunningName.Trim.ToLower Then


                'Mark End last Template
                If (POP_BGVMedia_Start <> Date.MinValue And POP_BGVMedia_Src <> "") Then
                    ' If the record can't start because the worker stayed busy, the sub exits with
                    ' the old name and start kept. The next tick then tries the same record again,
                    ' with a duration measured to that later moment.
                    If Not POP_DB_RecordRunTime(_3DLayers.BG_ClipLayer, POP_BGVMedia_Start, POP_BGVMedia_Src) Then Exit Sub
                    POP_BGVMedia_Start = Now
                    POP_BGVMedia_Src = RunningName
                Else
                    'Record new start time.... will record this in the DB once finished
                    POP_BGVMedia_Src = RunningName
                    POP_BGVMedia_Start = Now
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The duration is taken on entry, before any wait, so the pumping below doesn't lengthen it.
    ''' The worker receives an Object array holding the media name and the total seconds. False
    ''' comes back only when the worker is still busy after the wait. Otherwise True comes back,
    ''' including when cancellation is pending or aborting is set and nothing was started.
    ''' </summary>
    Private Function POP_DB_RecordRunTime(Layer As _3DLayers, dStartingDateTime As Date, sMediaName As String) As Boolean
        Dim dDur As TimeSpan = Now.Subtract(dStartingDateTime)
        If Layer = _3DLayers.FG_ClipLayer Then

            If db_FG_bgWorker.CancellationPending = False Then

                If (db_FG_bgWorker.IsBusy = False) Then
                    If frmUI.aborting = False Then db_FG_bgWorker.RunWorkerAsync(New Object() {sMediaName, dDur.TotalSeconds})
                Else
                    ' The worker is still busy with an earlier record. Messages are pumped for up
                    ' to 500 ms, or until aborting, and the start is then retried once. If the
                    ' worker is still busy after that, False is returned.
                    Dim d As DateTime = Now
                    ' DoEvents lets other UI events run during the wait, including the other
                    ' layer's timer tick. The loop also stops early once aborting is set.
                    While Not (Now >= d.AddMilliseconds(500) Or frmUI.aborting = True)
                        Application.DoEvents()
                    End While
                    If db_FG_bgWorker.CancellationPending = False Then
                        If db_FG_bgWorker.IsBusy = False Then
                            If frmUI.aborting = False Then
                                db_FG_bgWorker.RunWorkerAsync(New Object() {sMediaName, dDur.TotalSeconds})
                                LOG.AddMSG("ucPlaycntrl->ProcessFGVideo 1 -> Cannot write to DB. IsBusy", True)
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        ElseIf Layer = _3DLayers.BG_ClipLayer Then
            ' Same steps as the foreground branch, but on the background worker. A Layer value
            ' other than the two clip layers falls through to True without starting any worker.
            If db_BG_bgWorker.CancellationPending = False Then
                If (db_BG_bgWorker.IsBusy = False) Then
                    If frmUI.aborting = False Then db_BG_bgWorker.RunWorkerAsync(New Object() {sMediaName, dDur.TotalSeconds})
                Else
                    Dim d As DateTime = Now
                    While Not (Now >= d.AddMilliseconds(500) Or frmUI.aborting = True)
                        Application.DoEvents()
                    End While
                    If db_BG_bgWorker.CancellationPending = False Then
                        If db_BG_bgWorker.IsBusy = False Then
                            If frmUI.aborting = False Then
                                db_BG_bgWorker.RunWorkerAsync(New Object() {sMediaName, dDur.TotalSeconds})
                                LOG.AddMSG("ucPlaycntrl->ProcessBGVideo 1 -> Cannot write to DB. IsBusy", True)
                            End If
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function

    Private Sub tmr_FG_ClipProperties_Tick(sender As Object, e As EventArgs) Handles tmrFGClipProperties.Tick
        ' Same timer handling as the background tick: off during processing, so a DoEvents wait
        ' can't nest a foreground pass.
        tmrFGClipProperties.Enabled = False
        Process_FG_VideoProperties()
        tmrFGClipProperties.Enabled = True
    End Sub

    ''' <summary>
    ''' Follows the background pass step by step. Here getNextClipStatus is guarded only by the
    ''' outer aborting test, and an abort noticed inside the Try leaves the whole sub before the
    ''' file name is read.
    ''' </summary>
    Private Sub Process_FG_VideoProperties()
        Dim sClip As String
        If frmUI.aborting = False Then


            frmUI.mvp.getNextClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)

            If frmUI.aborting = False Then
                Dim PlayerState As _PlayerState = frmUI.mvp.getCurrentClipStatus(_3DIndex, _3DLayers.FG_ClipLayer)

                sClip = "NOTSET"
                Dim bErrorCatch As Boolean = False
                Try
                    If frmUI.aborting = True Then Exit Sub
                    sClip = frmUI.mvp.getClipFileName(_3DIndex, _3DLayers.FG_ClipLayer)
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->FG->getClipName Error:" & ex.Message.ToString(), True)
                    Else
                        LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->FG->getClipName Error", True)
                    End If
                    bErrorCatch = True
                End Try
                If bErrorCatch = False Then

                    'Dealing with a bitmap


                    If sClip IsNot Nothing AndAlso sClip.ToUpper = "__BITMAP__" Then

                        frmUI.mvp.stopClip(_3DIndex, _3DLayers.FG_ClipLayer)

                        frmUI.mvp.closeClip(_3DIndex, _3DLayers.FG_ClipLayer)


                    End If


                    ' Same mapping as on the background layer: Nothing, "" and exact-case
                    ' "__BITMAP__" become "".
                    If sClip = Nothing Or sClip = "__BITMAP__" Then sClip = ""

                    GrabThumb4Panel(_3DLayers.FG_ClipLayer, sClip)

                    If (sClip.Trim <> "" And sClip.Trim.ToUpper <> "NOTSET" And sClip.Trim.ToUpper <> "__BITMAP__") Then

                        Select Case PlayerState

                            Case _PlayerState.Running
                                SetFGButtons_Running(sClip)

                            Case _PlayerState.Paused
                                SetFGButtons_Paused(sClip)

                            Case _PlayerState.Stopped, _PlayerState.Uninitialized, _PlayerState.Dimentioned
                                SetFGButtons_Stopped()

                            Case _PlayerState.ClipError
                                SetFGButtons_Stopped()

                        End Select

                        'Update last Scheduled_Activity for live clips

                        UpdateDB_FGV(RunningName:=sClip)

                    Else
                        SetFGButtons_Stopped()
                        UpdateDB_FGV(RunningName:="")
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as GetBGClipPosition for the foreground layer. Example: position 80 and duration
    ''' 60 leave the remaining time at 0, which reads "00:00".
    ''' </summary>
    Private Function GetFGClipPosition() As String

        Dim sClipPosition As String = ""

        Dim dblClipPosition As Double = -1

        If frmUI.aborting = True Then
            sClipPosition = ""
            Return sClipPosition
        End If

        dblClipPosition = frmUI.mvp.getClipPosition(_3DIndex, _3DLayers.FG_ClipLayer, True)

        If dblClipPosition >= 0 Then
            'clip position message
            Dim sClipPos As String = String.Format("{0,3:f3}", dblClipPosition)
        End If

        If dblClipPosition < 0 Then
            sClipPosition = "-/-"
        Else
            Dim dblDuration As Double = -1
            'duration message

            If frmUI.aborting = True Then
                sClipPosition = ""
                Return sClipPosition
            End If

            dblDuration = frmUI.mvp.getClipDuration(_3DIndex, _3DLayers.FG_ClipLayer, True)

            If dblDuration < 0 Then dblDuration = 0

            Dim dblRemainingTime As Double = 0

            If (dblDuration >= dblClipPosition) Then
                dblRemainingTime = dblDuration - dblClipPosition
            End If

            If dblRemainingTime >= 0 Then
                sClipPosition = SecondsToTimeFormat(dblRemainingTime)
            End If

        End If

        Return sClipPosition

    End Function

    ''' <summary>
    ''' The foreground layouts drive the NBV controls, in the same order and with the same loop
    ''' marker as the background ones.
    ''' </summary>
    Private Sub SetFGButtons_Running(sFilePath As String)

        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PauseButton

        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition)

        lblClipNameNBV.Visible = True
        Dim sClipName As String = String.Empty
        Try
            sClipName = IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sClipName = String.Empty
        End Try

        SetLabelText_ThreadSafe(lblClipNameNBV, sClipName)

        lblLoopNBV.Visible = True
        Dim iloops As Integer = -255
        If frmUI.aborting = True Then Exit Sub
        iloops = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)


        If iloops <> -255 Then
            If iloops = 0 Then
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            Else
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            End If

        End If

    End Sub

    Private Sub SetFGButtons_Paused(sFilePath As String)

        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.PlayButton

        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition)

        lblClipNameNBV.Visible = True
        Dim sClipName As String = String.Empty
        Try
            sClipName = IO.Path.GetFileName(sFilePath)
        Catch ex As Exception
            sClipName = String.Empty
        End Try

        SetLabelText_ThreadSafe(lblClipNameNBV, sClipName)

        lblLoopNBV.Visible = True
        Dim iloops As Integer = -255
        If frmUI.aborting = True Then Exit Sub
        iloops = frmUI.mvp.getClipNumLoops(_3DIndex, _3DLayers.FG_ClipLayer)

        If iloops <> -255 Then
            If iloops = 0 Then
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            Else
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim serr As String = ex.Message
                End Try
            End If

        End If

    End Sub

    ''' <summary>
    ''' Hides and clears the foreground buttons and labels, the same way SetBGButtons_Stopped does
    ''' for the background.
    ''' </summary>
    Private Sub SetFGButtons_Stopped()

        cLblMBtn_StopNBV.ButtonType = cLblMediaButton.MediaButtonType.None  ' Do not want the stop button showing when no FG is present
        cLblMBtn_PlayPauseNBV.ButtonType = cLblMediaButton.MediaButtonType.None
        SetLabelText_ThreadSafe(lblClipPositionNBV, "")
        lblClipPositionNBV.Visible = False
        lblClipPositionNBV.Invalidate()
        SetLabelText_ThreadSafe(lblClipNameNBV, "")
        lblClipNameNBV.Visible = False
        lblClipNameNBV.Invalidate()

        lblLoopNBV.Image = Nothing
        lblLoopNBV.Visible = False


    End Sub

#End Region

#Region ":: Properties"
    ''' <summary>
    ''' Foreground tracking uses its own start and name fields, so both layers can have a run open
    ''' at once, and each is recorded through its own worker.
    ''' </summary>
    Private Sub UpdateDB_FGV(RunningName As String)


        If RunningName.Trim = "" Then
            'If Previous was running and now gone then mark end time
            If (POP_FGVMedia_Start <> Date.MinValue And POP_FGVMedia_Src <> "") Then
                POP_DB_RecordRunTime(_3DLayers.FG_ClipLayer, POP_FGVMedia_Start, POP_FGVMedia_Src)
                POP_FGVMedia_Start = Date.MinValue
                POP_FGVMedia_Src = ""
            End If
        Else
            ' Same rules as the background layer: trimmed, case-insensitive comparison, and the
            ' new clip's start time is set as soon as the old run is recorded.
            If POP_FGVMedia_Src.Trim.ToLower <> RunningName.Trim.ToLower Then


                'Mark End last Template
                If (POP_FGVMedia_Start <> Date.MinValue And POP_FGVMedia_Src <> "") Then
                    If Not POP_DB_RecordRunTime(_3DLayers.FG_ClipLayer, POP_FGVMedia_Start, POP_FGVMedia_Src) Then Exit Sub
                    POP_FGVMedia_Start = Now
                    POP_FGVMedia_Src = RunningName
                Else
                    'Record new start time.... will record this in the DB once finished
                    POP_FGVMedia_Src = RunningName
                    POP_FGVMedia_Start = Now
                End If

            End If

        End If

    End Sub

#End Region

#Region " :: Internal Variables "
    ''' <summary>
    ''' Created for every instance, but added to gbox_Live only in Load, for PRO_3G and PRO_4k.
    ''' </summary>
    Private WithEvents LEDLive As New LedBulb
    Private myType As _ControlTypes
    Private CurrentMediaType As MediaType = MediaType.None
    Private QueuedSrcPath As String = String.Empty
    Private LiveSrcPath As String = String.Empty
    Private sLastUsedBGBugTransition As String = "Crossfade"
    Private sLastUsedFGBugTransition As String = "Crossfade"

    'Table Values
    Private POP_BGVMedia_Start As Date = Date.MinValue
    ''' <summary>
    ''' Read together with the start field: "" with Date.MinValue means no clip is being timed. A
    ''' name with a real start is an open run, recorded when the name changes or empties.
    ''' </summary>
    Private POP_BGVMedia_Src As String = String.Empty 'Indicates the current state
    Private POP_FGVMedia_Start As Date = Date.MinValue
    Private POP_FGVMedia_Src As String = String.Empty 'Indicates the current state
    Private POP_Bug_Start As Date = Date.MinValue
    Private POP_Bug_End As Date = Date.MinValue

    ''' <summary>
    ''' One worker per layer, so a background record never waits on a foreground one. A
    ''' BackgroundWorker can't start again while IsBusy, which is why POP_DB_RecordRunTime waits and
    ''' retries.
    ''' </summary>
    Private WithEvents db_BG_bgWorker As BackgroundWorker = New BackgroundWorker
    Private WithEvents db_FG_bgWorker As BackgroundWorker = New BackgroundWorker

    Private myDB As New clsDBLogger
    ''' <summary>
    ''' Matches SetLabelText_ThreadSafe's signature so that method can re-invoke itself through
    ''' BeginInvoke.
    ''' </summary>
    Private Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)
    ' Defaulted Settings
    Private mySwitcherMode As Boolean = False
    Private myLocked As Boolean = False
    Private my_Display_Name As String = ""
    Private myID_Color As Integer = 0
    Private myOffsetX As Integer = 0
    Private myVideoResizeMethod As VideoResizeOptions = VideoResizeOptions.StretchToFit
    Private myOverlayResizeMethod As OverlayResizeOptions = OverlayResizeOptions.NoResize

    Private _BGStop2Level As StopClipMethod = StopClipMethod.FadeToTransparent
    Private _FGStop2Level As StopClipMethod = StopClipMethod.FadeToTransparent
    Private _LiveSource As Live_Sources = Live_Sources.PGM
#End Region

#Region ":: Public Variables"
    Private BGVPlaylist As New clsPlaylist
    Public BGV_AccululatedCounter As Integer = 0

    Private FGVPlaylist As New clsPlaylist
    Public FGV_AccululatedCounter As Integer = 0

    ''' <summary>
    ''' Foreground transition defaults are Crossfade with an InCubic curve over 0.5; both bug groups
    ''' below start from the same three values.
    ''' </summary>
    Public FGVTransitionName As String = "Crossfade"
    Public FGVTransitionCurve As String = "InCubic"
    Public FGVTransitionDuration As Double = 0.5

#End Region

#Region "BGBugPlaylist"
    Private BG_BugPlaylist As New clsPlaylist
    Public BG_BUG_AccululatedCounter As Integer = 0
    Public BG_BugTransitionName As String = "Crossfade"
    Public BG_BugTransitionCurve As String = "InCubic"
    Public BG_BugTransitionDuration As Double = 0.5


#Region "FG Bug Playlist"
    Private FG_BugPlaylist As New clsPlaylist
    Public FG_BUG_AccululatedCounter As Integer = 0
    Public FG_BugTransitionName As String = "Crossfade"
    Public FG_BugTransitionCurve As String = "InCubic"
    Public FG_BugTransitionDuration As Double = 0.5

#End Region

#End Region

#Region "Playout3D"
    Private _ForegroundGfxTemplate As New clsGFXTemplate
    Private _BackgroundGfxTemplate As New clsGFXTemplate

    ' Media Items
    Private bBusyDrawingFG As Boolean = False
    Private bBusyDrawingBG As Boolean = False

#End Region

End Class
