Imports System.IO
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Data.Odbc

Imports MySql
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports Bulb

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Created for every instance, but only added to gbox_Live when MiniMode is False.
    ''' </summary>
    Dim LEDLive As New Bulb.LedBulb
    Dim CurrentMediaType As MediaType = MediaType.None
    Dim QueuedSrcPath As String = ""
    Dim LiveSrcPath As String = ""
    Dim QueuedBugSRC As String = ""
    Dim LiveBugSRC As String = ""
    Dim QueuedPLayListSRC As String = ""
    Dim sLastUsedBGBugTransition As String = "Crossfade"
    Dim sLastUsedFGBugTransition As String = "Crossfade"
    Dim sLastUsedFGClipTransition As String = "Crossfade"
    Dim sLastUsedBGClipTransition As String = "Crossfade"
    ''' <summary>
    ''' Read once when the control is built; a later change to ClipDirectory is not seen by this
    ''' control.
    ''' </summary>
    Dim sMediaDirectory As String = glob_ProgramSettings.ClipDirectory
    Dim myZoom As Integer = 1

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Field initializers run before the constructor body in VB, so both workers already exist
        ' here. WorkerSupportsCancellation must be True for CancelAsync to set the
        ' CancellationPending flag that the UpdateDB_ subs check.
        If db_BG_bgWorker IsNot Nothing Then
            db_BG_bgWorker.WorkerReportsProgress = True
            db_BG_bgWorker.WorkerSupportsCancellation = True
        End If
        If db_FG_bgWorker IsNot Nothing Then
            db_FG_bgWorker.WorkerReportsProgress = True
            db_FG_bgWorker.WorkerSupportsCancellation = True
        End If
    End Sub

    Private Sub uc_PlayCntrl_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' In MiniMode the LED is never added and the whole live group box is hidden.
        If glob_ProgramSettings.MiniMode = False Then
            ' Add LED to show if assigned to live
            LEDLive.Location = pic_liveLED.Location
            LEDLive.Size = pic_liveLED.Size
            LEDLive.Color = System.Drawing.Color.LightGreen
            gbox_Live.Controls.Add(LEDLive)
        Else
            gbox_Live.Visible = False
        End If
    End Sub

    ' This delegate enables asynchronous calls for setting
    ' the text property on a Label control.
    Delegate Sub SetLabelText_Delegate(ByVal Label As Label, ByVal text As String)

    ' This method demonstrates a pattern for making thread-safe
    ' calls on a Windows Forms control.
    '
    ' If the calling thread is different than the thread that
    ' created the Label control, this method creates a
    ' SetLabelText_Delegate and calls itself asynchronously using the
    ' Invoke method.
    '
    ' If the calling thread is the same as the thread that created
    ' the Label control, the Label control is set directly.
    Private Sub SetLabelText_ThreadSafe(ByVal Label As Label, ByVal text As String)
        ' InvokeRequired required compares the thread ID of the
        ' calling thread to the thread ID of the creating thread.
        ' If these threads are different, it returns true.
        If Label.InvokeRequired Then
            Dim d As New SetLabelText_Delegate(AddressOf SetLabelText_ThreadSafe)
            ' BeginInvoke returns without waiting, so the text is applied later on the UI thread,
            ' in call order. Only the text goes through here; callers set Visible directly.
            Me.BeginInvoke(d, New Object() {Label, text})
        Else
            Label.Text = text
        End If
    End Sub

#Region "BG variables/settings"

    ' 04/24/2013 added switch for logging
    ' 04/19/2013 added backgroundworker/property member vars
    Private Sub tmr_BG_ClipProperties_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
 Handles tmrBGClipProperties.Tick
        ' 01/23/2013 - copied from PGM
        tmrBGClipProperties.Enabled = False

        ' The timer stays off while this runs, because UpdateDB_BGV can pump messages with
        ' DoEvents for up to 500 ms, and a new Tick must not re-enter this work.
        Process_BG_VideoProperties()

        tmrBGClipProperties.Enabled = True

    End Sub

    ' 02/06/2013 update BG buttons and clip name
    ' 01/23/2013 moved logic to separate function
    Private Function Process_BG_VideoProperties() As Boolean
        ' aborting is checked before every call into frmUI.mvp, so no player call is started
        ' during shutdown.
        If frmUI.aborting Then Exit Function

        ' Get the layer and clip status and file path
        ' 01/23/2013
        Dim mvp_next_state As _PlayerState = _
            frmUI.mvp.getNextClipStatus(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer)
        If frmUI.aborting Then Exit Function
        Dim mvp_current_state As _PlayerState = _
        frmUI.mvp.getCurrentClipStatus(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer)

        ' 05/08/2013 if debugging, save it to log
        If glob_ProgramSettings.Debug Then LOG.AddMSG(String.Concat("ProcessBGVideo->NextClipStatus ", mvp_next_state.ToString), False)

        ' 02/06/2013 only update when clip is running
        If mvp_next_state = _PlayerState.Initializing Or _
            mvp_next_state = _PlayerState.Ready Or _
            mvp_next_state = _PlayerState.Paused Then
            ' restart tmrBGClipProperties and wait
            ' 05/08/2013 if debugging, save it to log
            If glob_ProgramSettings.Debug Then _
                LOG.AddMSG(String.Concat("ProcessBGVideo->NextClipStatus BG Sign [", _3DIndex.ToString, "] is Initializing/Ready/Paused, restart tmrBVClipProperties and wait"), False)
            ' While the next clip is Initializing, Ready or Paused, the thumbnail, buttons and
            ' play log are all left as they are; the next tick tries again.
            Exit Function
        End If

        ' Sentinel that the check below filters out, along with empty text and __BITMAP__.
        Dim sFilePath As String = "NOTSET"
        Dim bError As Boolean = False
        Try
            If frmUI.aborting Then Exit Function
            ' 10/02/2012 changed this to look at NEXT status (pending load of new video) - 1 sec delay increase - 
            sFilePath = frmUI.mvp.getClipFileName(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer)

            ' 05/08/2013 if debugging, save it to log
            If glob_ProgramSettings.Debug Then _
                LOG.AddMSG(String.Concat("ucPlayCntrl->ProcessBGVideo->BG->getClipName:", sFilePath), False)

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG(String.Concat("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error:", ex.Message.ToString), True)
            Else
                LOG.AddMSG("ucPlayCntrl->ProcessBGVideo->BG->getClipName Error", True)
            End If
            bError = True
        End Try
        ' On an error the buttons and labels keep their last state.
        If bError Then Exit Function

        ' 11/19/2012
        If sFilePath = Nothing Or sFilePath = "__BITMAP__" Then
            ' In VB a Nothing string compares equal to "", so both end up here as "". Mapping them
            ' and __BITMAP__ to "" keeps Trim from failing and makes a bitmap layer show as
            ' stopped.
            sFilePath = New String("")
        End If

        ' 01/23/2013 update thumbnail no matter what
        GrabThumb4Panel(_3DLayers.BG_ClipLayer, sFilePath)

        ' Compared trimmed and upper-cased, so only a real path reaches the buttons and the play
        ' log.
        If sFilePath.Trim <> "" And sFilePath.Trim.ToUpper <> "NOTSET" And sFilePath.Trim.ToUpper <> "__BITMAP__" Then
            ' States not listed here, such as Initializing or Ready, leave the buttons as they
            ' were. The play log below still runs.
            Select Case mvp_current_state
                Case _PlayerState.Running
                    Me.SetBGButtons_Running(sFilePath)
                ' Reached only when the current clip is Paused but the next clip is not
                ' Initializing, Ready or Paused.
                Case _PlayerState.Paused
                    Me.SetBGButtons_Paused(sFilePath)
                Case _PlayerState.Stopped, _PlayerState.Uninitialized, _PlayerState.Dimentioned
                    Me.SetBGButtons_Stopped()
                Case _PlayerState.ClipError
                    Me.SetBGButtons_Stopped()
            End Select
            ' A clip's time is sent only when a different path is reported. When no clip is
            ' reported, this is not called, so the old clip is not closed. If that clip comes back
            ' later, its time still counts from the first start.
            UpdateDB_BGV(sFilePath)
        Else
            ' 02/04/2013 update buttons to STOPPED
            Me.SetBGButtons_Stopped()
        End If
    End Function

    ' 01/24/2013 move to separate
    Private Function GetBGClipPosition() As String
        Dim sPos As String = "" ' Blankify
        Dim dClipPos As Double = -1.0
        ' Returns "" while aborting and "-/-" for a negative position. Otherwise it returns the
        ' remaining time, not the position.
        If frmUI.aborting Then sPos = "" : Return sPos
        dClipPos = frmUI.mvp.getClipPosition(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer, True)
        ' 07/27/2012 punt if position is less than 0
        If dClipPos < 0 Then sPos = "-/-" : Return sPos

        ' 10/02/2012 Show 3 digits of precision, not 6
        Dim sClip As String = String.Format("{0,3:f3}", dClipPos)

        ' Show NUMBER OF LOOPS, etc too?
        Dim dClipDur As Double = -1.0
        If frmUI.aborting Then sPos = "" : Return sPos
        dClipDur = frmUI.mvp.getClipDuration(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer, True)
        ' With the duration clamped to 0, any positive position gives a remaining time of 0.000.
        If dClipDur < 0 Then dClipDur = 0 ' guard against any negative that shouldnt be messing with the start of the interface.

        Dim sClipDur As String = String.Format("{0,3:f3}", dClipDur)
        ' This can fix negative countdown, but adds complexity.
        Dim dClipRemaining = 0.0
        ' Example: duration 30.5, position 12.25 gives "18.250". A position past the end shows
        ' 0.000, never a negative countdown.
        If dClipDur >= dClipPos Then
            dClipRemaining = dClipDur - dClipPos
        End If
        Dim sClipRemain As String = ""
        ' dClipRemaining is never negative here, so this branch always runs.
        If dClipRemaining >= 0.0 Then
            sClipRemain = String.Format("{0,3:f3}", dClipRemaining)
            ' 05/12/2013
            sPos = sClipRemain
        End If

        ' The {0,3:f3} format always gives three decimals, and that is at least five characters,
        ' so the width of 3 never pads.
        Return sPos
    End Function

    ''' <summary>
    ''' Shows Stop and Pause, the remaining time, the file name and the loop icon for a running
    ''' background clip.
    ''' </summary>
    Private Sub SetBGButtons_Running(sFilePath As String)
        ' Playing - Start Pause Stop PAUSE/STOP
        cLblMBtn_StopBV.Visible = True
        cLblMBtn_PauseBV.Visible = True
        cLblMBtn_PlayBV.Visible = False

        ' Set the Position on the screen
        ' 01/23/2013 -> moved to sub
        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition())

        ' ---- Set the Video clip on the screen ----
        lblClipNameBV.Visible = True
        Dim fInfo As FileInfo
        Dim sFN As String = ""

        ' FileInfo.Name is taken from the path string alone; the file need not exist.
        fInfo = New System.IO.FileInfo(sFilePath)
        If fInfo IsNot Nothing Then
            sFN = fInfo.Name
        End If
        fInfo = Nothing

        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipNameBV, sFN)


        ' ---- Set the Loop # ----
        lblLoopBV.Visible = True
        Dim iLoops As Integer = -255
        ' When aborting, the buttons and name are already updated but the loop icon is left as it
        ' was.
        If frmUI.aborting Then Exit Sub
        iLoops = frmUI.mvp.getClipNumLoops(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer)

        ' -255 means no count was read, and the previous icon stays. 0 shows the endless-loop
        ' icon. Any other count, not only 1, shows the same x1 image.
        If iLoops <> -255 Then
            If iLoops = 0 Then
                ' Infinity (mobius) logo
                ' 02/04/2013
                Try
                    ' If loading the image fails, the exception is dropped and the label keeps its
                    ' old image.
                    SetLoopImage(lblLoopBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            Else
                ' Numerical Loop number
                ' 02/04/2013 clone it to avoid errors when object is disposed()
                Try
                    SetLoopImage(lblLoopBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            End If
        End If
    End Sub

    Private Sub SetLoopImage(ByVal lbl As Label, ByVal res As Image)
        Dim oldImage As Image = lbl.Image
        lbl.Image = CType(res.Clone, Image)
        res.Dispose()
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    ''' <summary>
    ''' Same as Running, except Play replaces Pause.
    ''' </summary>
    Private Sub SetBGButtons_Paused(sFilePath As String)
        'Pause - Start STOP PLAY
        cLblMBtn_StopBV.Visible = True
        cLblMBtn_PauseBV.Visible = False
        cLblMBtn_PlayBV.Visible = True

        ' Set the Position on the screen
        ' 01/23/2013 -> moved to sub
        lblClipPositionBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionBV, GetBGClipPosition())

        ' ---- Set the Video clip on the screen ----
        lblClipNameBV.Visible = True
        Dim fInfo As FileInfo
        Dim sFN As String = ""

        fInfo = New System.IO.FileInfo(sFilePath)
        If fInfo IsNot Nothing Then
            sFN = fInfo.Name
        End If
        fInfo = Nothing

        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipNameBV, sFN)


        ' ---- Set the Loop # ----
        lblLoopBV.Visible = True
        Dim iLoops As Integer = -255
        If frmUI.aborting Then Exit Sub
        iLoops = frmUI.mvp.getClipNumLoops(_3DIndex, frmUI.mvp.E3DLayers.BG_ClipLayer)

        If iLoops <> -255 Then
            If iLoops = 0 Then
                ' Infinity (mobius) logo
                ' 02/04/2013
                Try
                    SetLoopImage(lblLoopBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            Else
                ' Numerical Loop number
                ' 02/04/2013 clone it to avoid errors when object is disposed()
                Try
                    SetLoopImage(lblLoopBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides all buttons and labels and clears their text and loop image.
    ''' </summary>
    Private Sub SetBGButtons_Stopped()
        ' Stopped - All buttons are off
        cLblMBtn_StopBV.Visible = False
        cLblMBtn_PauseBV.Visible = False
        cLblMBtn_PlayBV.Visible = False

        ' Set the Position on the screen
        ' 01/23/2013 -> moved to sub
        lblClipPositionBV.Visible = False
        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipPositionBV, "")

        ' ---- Set the Video clip on the screen ----
        lblClipNameBV.Visible = False
        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipNameBV, "")

        ' ---- Set the Loop # ----
        lblLoopBV.Image = Nothing
        lblLoopBV.Visible = False
    End Sub


    ' variables to eval playing status of 3D signs
    ' these are at uc_PlayCntrl level so each cntrl can log its own data
    Dim POP_BVMedia_Start As Date = Nothing
    ''' <summary>
    ''' Date = Nothing is Date.MinValue. A start equal to MinValue means no clip has been seen yet
    ''' on this layer.
    ''' </summary>
    Dim POP_BVMedia_End As Date = Nothing
    Dim POP_BVMedia_Src As String = Nothing

    ' 02/06/2013
    ' 01/23/2013 moved logic to new function to share with Processing Job
    Private Sub UpdateDB_BGV(ByVal RunningName As String)
        ' this is where we are going to write to the
        ' database to keep track of playlist activity
        ' being defined here so we can eventually make collection classes
        ' that contain a start and stop variable
        ' and so each signage panel can create these as necessary

        ' 10/02/2012 ONLY APPLIES to BV/PGM/FG type files.
        ' individual overlays will log their own status (maybe)
        If POP_BVMedia_Start <> Nothing Then
            ' already initialized, just check to see if the
            ' SOURCE has changed
            If POP_BVMedia_Src = RunningName Then
                ' Same path as before: the clip is still counting, so nothing is sent.
                Exit Sub
            Else
                ' 8/29/2012
                ' Hit a problem with the PGM starting and stopping constantly
                ' Could be a problem with mvp->getName (failing)
                ' ----- so we only log if the existing media if not ""
                If POP_BVMedia_Src <> "" Then
                    ' If the stored source is "", the change is neither logged nor stored, and the
                    ' start time stays.
                    POP_BVMedia_End = Now
                    ' compare so we know the duration
                    ' and pass to the database
                    Dim dur As TimeSpan = POP_BVMedia_End.Subtract(POP_BVMedia_Start)
                    ' 8/29/2012

                    ' 3/31/2013 ENQUEUE FOR DB WRITE
                    If db_BG_bgWorker.CancellationPending Then
                        ' JUST ABORT THE WHOLE DAMN THING
                        Exit Sub
                    Else
                        If Not db_BG_bgWorker.IsBusy Then
                            If frmUI.aborting Then Exit Sub
                            ' The worker gets e.Argument as an Object array: source path first,
                            ' then seconds played as a Double. Example: a clip first seen 150.5 s
                            ' before the change sends 150.5.
                            db_BG_bgWorker.RunWorkerAsync(New Object() {POP_BVMedia_Src, dur.TotalSeconds})
                            ' What occurs when we go into this tmr again between scheduled entries? wont write again apparently.
                        Else
                            Dim dWaitStart As DateTime = Now
                            ' Pumps messages for up to 500 ms, or until aborting, waiting for the
                            ' previous write. Other UI events, including the FG timer tick, can
                            ' run inside this loop.
                            While DateTime.Compare(Now, dWaitStart.AddMilliseconds(500)) < 0 And Not frmUI.aborting
                                Application.DoEvents()
                            End While
                            ' DO ONE LAST CHECK
                            If db_BG_bgWorker.CancellationPending Then
                                ' JUST ABORT THE WHOLE DAMN THING
                                Exit Sub
                            Else
                                If Not db_BG_bgWorker.IsBusy Then
                                    If frmUI.aborting Then Exit Sub
                                    ' This message is written when the delayed write does start.
                                    ' If the worker is still busy, the start time and source are
                                    ' kept, so a later tick sends this clip.
                                    db_BG_bgWorker.RunWorkerAsync(New Object() {POP_BVMedia_Src, dur.TotalSeconds})
                                    LOG.AddMSG("ucPlaycntrl->ProcessBGVideo 1 -> Cannot write to DB. IsBusy", True)
                                Else
                                    Exit Sub
                                End If
                            End If
                        End If
                        ' The new clip's time starts here, after any wait. Times are measured
                        ' between ticks that see a change, so they are only as exact as the tick
                        ' spacing.
                        POP_BVMedia_Start = Now
                        POP_BVMedia_Src = RunningName
                    End If
                End If
            End If
        Else
            ' new, set so we know the start time
            POP_BVMedia_Start = Now
            ' The first path seen only starts the clock; nothing is sent.
            POP_BVMedia_Src = RunningName
        End If
    End Sub

#End Region

#Region "FG Overlays"


    ''' <summary>
    ''' The timer is off while processing, for the same re-entry reason as the BG tick.
    ''' </summary>
    Private Sub tmr_FG_ClipProperties_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
 Handles tmrFGClipProperties.Tick
        ' 04/11/2013
        tmrFGClipProperties.Enabled = False

        Process_FG_VideoProperties()

        ' 04/11/2013
        tmrFGClipProperties.Enabled = True
    End Sub

    ' 02/06/2013 update buttons and clip name
    ' 01/23/2013 moved logic to new function to share with processing job
    Private Function Process_FG_VideoProperties() As Boolean
        ' Mirrors Process_BG_VideoProperties for FG_ClipLayer, with the same early exits and
        ' filters.
        If frmUI.aborting Then Exit Function
        Dim mvp_next_state As _PlayerState = _
            frmUI.mvp.getNextClipStatus(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer)
        If frmUI.aborting Then Exit Function
        Dim mvp_current_state As _PlayerState = _
        frmUI.mvp.getCurrentClipStatus(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer)

        ' 05/08/2013 if debugging, save it to log
        If glob_ProgramSettings.Debug Then LOG.AddMSG(String.Concat("ProcessfGVideo->NextClipStatus ", mvp_next_state.ToString), False)

        ' 02/06/2013 only update when clip is running
        If mvp_next_state = _PlayerState.Initializing Or _
            mvp_next_state = _PlayerState.Ready Or _
            mvp_next_state = _PlayerState.Paused Then
            ' restart tmrBVClipProperties and wait
            ' 05/08/2013 if debugging, save it to log
            If glob_ProgramSettings.Debug Then _
                LOG.AddMSG(String.Concat("ProcessFGVideo->NextClipStatus fG Sign [", _3DIndex.ToString, "] is Initializing/Ready/Paused, restart tmrBVClipProperties and wait"), False)
            Exit Function
        End If

        Dim sFilePath As String = "NOTSET"
        Dim bError As Boolean = False
        Try
            If frmUI.aborting Then Exit Function
            ' 10/02/2012 changed this to look at NEXT status (pending load of new video) - 1 sec delay increase - 
            sFilePath = frmUI.mvp.getClipFileName(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer)

            ' 05/08/2013 if debugging, save it to log
            If glob_ProgramSettings.Debug Then _
                LOG.AddMSG(String.Concat("ucPlayCntrl->ProcessFGVideo->FG->getClipName:", sFilePath), False)

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG(String.Concat("ucPlayCntrl->ProcessFGVideo->FG->getClipName Error:", ex.Message.ToString), True)
            Else
                LOG.AddMSG("ucPlayCntrl->ProcessFGVideo->FG->getClipName Error", True)
            End If
            bError = True
        End Try
        If bError Then Exit Function

        ' 11/19/2012
        If sFilePath = Nothing Or sFilePath = "__BITMAP__" Then
            sFilePath = New String("")
        End If

        ' 01/23/2013 update thumbnail no matter what
        GrabThumb4Panel(_3DLayers.FG_ClipLayer, sFilePath)

        ' Only a real path updates the FG buttons and play log. Empty, NOTSET and __BITMAP__ show
        ' as stopped.
        If sFilePath.Trim <> "" And sFilePath.Trim.ToUpper <> "NOTSET" And sFilePath.Trim.ToUpper <> "__BITMAP__" Then
            Select Case mvp_current_state
                Case _PlayerState.Running
                    Me.SetFGButtons_Running(sFilePath)
                Case _PlayerState.Paused
                    Me.SetFGButtons_Paused(sFilePath)
                Case _PlayerState.Stopped, _PlayerState.Uninitialized, _PlayerState.Dimentioned
                    Me.SetFGButtons_Stopped()
                Case _PlayerState.ClipError
                    Me.SetFGButtons_Stopped()
            End Select
            UpdateDB_FGV(sFilePath)
        Else
            ' 02/04/2013 update buttons to STOPPED
            Me.SetFGButtons_Stopped()
        End If

    End Function

    ' 01/24/2013 move to separate
    Private Function GetFGClipPosition() As String
        ' Returns "" while aborting, "-/-" for a negative position, and otherwise the remaining
        ' time, e.g. duration 20, position 5 gives "15.000".
        Dim sPos As String = "" ' Blankify
        Dim dClipPos As Double = -1.0
        If frmUI.aborting Then sPos = "" : Return sPos
        dClipPos = frmUI.mvp.getClipPosition(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer, True)
        ' 07/27/2012 punt if position is less than 0
        If dClipPos < 0 Then sPos = "-/-" : Return sPos

        ' 10/02/2012 Show 3 digits of precision, not 6
        Dim sClip As String = String.Format("{0,3:f3}", dClipPos)

        ' Show NUMBER OF LOOPS, etc too?
        Dim dClipDur As Double = -1.0
        If frmUI.aborting Then sPos = "" : Return sPos
        dClipDur = frmUI.mvp.getClipDuration(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer, True)
        If dClipDur < 0 Then dClipDur = 0 ' guard against any negative that shouldnt be messing with the start of the interface.


        Dim sClipDur As String = String.Format("{0,3:f3}", dClipDur)

        ' This can fix negative countdown, but adds complexity.
        Dim dClipRemaining = 0.0
        If dClipDur >= dClipPos Then
            dClipRemaining = dClipDur - dClipPos
        End If

        Dim sClipRemain As String = ""
        If dClipRemaining >= 0.0 Then
            sClipRemain = String.Format("{0,3:f3}", dClipRemaining)
            ' 05/12/2013
            sPos = sClipRemain
        End If

        Return sPos
    End Function

    ''' <summary>
    ''' FG twin of SetBGButtons_Running, using the NBV controls.
    ''' </summary>
    Private Sub SetFGButtons_Running(sFilePath As String)
        ' Playing - Start Pause Stop PAUSE/STOP
        cLblMBtn_StopNBV.Visible = True
        cLblMBtn_PauseNBV.Visible = True
        cLblMBtn_PlayNBV.Visible = False

        ' Set the Position on the screen
        ' 01/23/2013 -> moved to sub
        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition())

        ' ---- Set the Video clip on the screen ----
        lblClipNameNBV.Visible = True
        Dim fInfo As FileInfo
        Dim sFN As String = ""

        fInfo = New System.IO.FileInfo(sFilePath)
        If fInfo IsNot Nothing Then
            sFN = fInfo.Name
        End If
        fInfo = Nothing

        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipNameNBV, sFN)


        ' ---- Set the Loop # ----
        lblLoopNBV.Visible = True
        Dim iLoops As Integer = -255
        If frmUI.aborting Then Exit Sub
        iLoops = frmUI.mvp.getClipNumLoops(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer)

        ' -255 leaves the icon unchanged. 0 shows the endless-loop icon; any other count shows x1.
        If iLoops <> -255 Then
            If iLoops = 0 Then
                ' Infinity (mobius) logo
                ' 02/04/2013
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            Else
                ' Numerical Loop number
                ' 02/04/2013 clone it to avoid errors when object is disposed()
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached only when the current FG clip is Paused and the next is not Initializing, Ready or
    ''' Paused.
    ''' </summary>
    Private Sub SetFGButtons_Paused(sFilePath As String)
        'Pause - Start STOP PLAY
        cLblMBtn_StopNBV.Visible = True
        cLblMBtn_PauseNBV.Visible = False
        cLblMBtn_PlayNBV.Visible = True

        ' Set the Position on the screen
        ' 01/23/2013 -> moved to sub
        lblClipPositionNBV.Visible = True
        SetLabelText_ThreadSafe(lblClipPositionNBV, GetFGClipPosition())

        ' ---- Set the Video clip on the screen ----
        lblClipNameNBV.Visible = True
        Dim fInfo As FileInfo
        Dim sFN As String = ""

        fInfo = New System.IO.FileInfo(sFilePath)
        If fInfo IsNot Nothing Then
            sFN = fInfo.Name
        End If
        fInfo = Nothing

        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipNameNBV, sFN)


        ' ---- Set the Loop # ----
        lblLoopNBV.Visible = True
        Dim iLoops As Integer = -255
        If frmUI.aborting Then Exit Sub
        iLoops = frmUI.mvp.getClipNumLoops(_3DIndex, frmUI.mvp.E3DLayers.FG_ClipLayer)

        If iLoops <> -255 Then
            If iLoops = 0 Then
                ' Infinity (mobius) logo
                ' 02/04/2013
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.mobius32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            Else
                ' Numerical Loop number
                ' 02/04/2013 clone it to avoid errors when object is disposed()
                Try
                    SetLoopImage(lblLoopNBV, My.Resources.x1_32)
                Catch ex As Exception
                    Dim sEx As String = ex.Message
                End Try
            End If
        End If
    End Sub

    Private Sub SetFGButtons_Stopped()
        ' Stopped - All buttons are off
        cLblMBtn_StopNBV.Visible = False
        cLblMBtn_PauseNBV.Visible = False
        cLblMBtn_PlayNBV.Visible = False

        ' Set the Position on the screen
        ' 01/23/2013 -> moved to sub
        lblClipPositionNBV.Visible = False
        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipPositionNBV, "")

        ' ---- Set the Video clip on the screen ----
        lblClipNameNBV.Visible = False
        ' 04/19/2013 <- USE THREAD-SAFE
        SetLabelText_ThreadSafe(lblClipNameNBV, "")

        ' ---- Set the Loop # ----
        lblLoopNBV.Image = Nothing
        lblLoopNBV.Visible = False
    End Sub

    ''' <summary>
    ''' Same rules as UpdateDB_BGV, on the FG worker. If a cancellation is pending, or aborting, the
    ''' start and source are kept, so a later call sends a longer duration for the same clip.
    ''' </summary>
    Private Sub UpdateDB_FGV(ByVal RunningName As String)
        ' this is where we are going to write to the
        ' database to keep track of playlist activity
        ' being defined here so we can eventually make collection classes
        ' that contain a start and stop variable
        ' and so each signage panel can create these as necessary

        ' 10/02/2012 ONLY APPLIES to BV/PGM/FG type files.
        ' individual overlays will log their own status (maybe)
        If POP_NBVMedia_Start <> Nothing Then
            ' already initialized, just check to see if the
            ' SOURCE has changed
            If POP_NBVMedia_Src = RunningName Then
                Exit Sub
            Else
                ' 8/29/2012
                ' Hit a problem with the PGM starting and stopping constantly
                ' Could be a problem with mvp->getName (failing)
                ' ----- so we only log if the existing media if not ""
                If POP_NBVMedia_Src <> "" Then
                    POP_NBVMedia_End = Now
                    ' compare so we know the duration
                    ' and pass to the database
                    Dim dur As TimeSpan = POP_NBVMedia_End.Subtract(POP_NBVMedia_Start)
                    ' 8/29/2012

                    ' 3/31/2013 ENQUEUE FOR DB WRITE
                    If db_FG_bgWorker.CancellationPending Then
                        ' JUST ABORT THE WHOLE DAMN THING
                        Exit Sub
                    Else
                        If Not db_FG_bgWorker.IsBusy Then
                            If frmUI.aborting Then Exit Sub
                            db_FG_bgWorker.RunWorkerAsync(New Object() {POP_NBVMedia_Src, dur.TotalSeconds})
                        Else
                            Dim dWaitStart As DateTime = Now
                            ' Up to 500 ms of message pumping, and other handlers may run
                            ' meanwhile. If the worker is still busy afterwards, this clip's
                            ' record is sent on a later tick.
                            While DateTime.Compare(Now, dWaitStart.AddMilliseconds(500)) < 0 And Not frmUI.aborting
                                Application.DoEvents()
                            End While
                            ' DO ONE LAST CHECK
                            If db_FG_bgWorker.CancellationPending Then
                                ' JUST ABORT THE WHOLE DAMN THING
                                Exit Sub
                            Else
                                If Not db_FG_bgWorker.IsBusy Then
                                    If frmUI.aborting Then Exit Sub
                                    db_FG_bgWorker.RunWorkerAsync(New Object() {POP_NBVMedia_Src, dur.TotalSeconds})
                                    LOG.AddMSG("ucPlaycntrl->ProcessFGVideo 1 -> Cannot write to DB. IsBusy", True)
                                Else
                                    Exit Sub
                                End If
                            End If
                        End If
                        POP_NBVMedia_Start = Now
                        POP_NBVMedia_Src = RunningName
                    End If
                End If
            End If
        Else
            ' new, set so we know the start time
            POP_NBVMedia_Start = Now
            POP_NBVMedia_Src = RunningName
        End If
    End Sub


#End Region


    ''' <summary>
    ''' Draws only when total and position are both above 1, position is below total, and both sizes
    ''' are above 1.
    ''' </summary>
    Private Sub DrawPie(ByRef e As Graphics, dClipTotalLength As Double, dClipPosition As Double, iDrawWidth As Integer, iDrawHeight As Integer)
        ' Draw an elipse

        ' Set the colors
        Dim clr1 As Color = Color.FromArgb(10, Color.Gray)
        Dim clr2 As Color = Color.FromArgb(70, Color.White)
        Dim clr3 As Color = Color.FromArgb(175, Color.Red)

        ' Create a couple of brushes, a pen and some holding variables
        Dim brsh1 As New SolidBrush(clr1)
        Dim brsh2 As New SolidBrush(clr2)
        Dim pen1 As New Pen(clr3)
        ' Red portion (current remaining percent)
        Dim intDegrees As Integer = -1

        ' Degrees = CInt(360 * position / total). Example: position 15 of 60 gives 90. Position
        ' 59.95 of 60 rounds to 360, and position 1.05 of 1000 rounds to 0; neither is drawn.
        If dClipTotalLength > 1.0 And dClipPosition > 1.0 And dClipPosition < dClipTotalLength And iDrawWidth > 1 And iDrawHeight > 1 Then
            ' Calculate the degrees remaining for the pie chart
            intDegrees = CInt(360 * (dClipPosition / dClipTotalLength))

            If intDegrees > 0 And intDegrees < 360 Then ' Do not draw if zero or 360 - too small to see anyway.
                ' Create a rectangle
                Dim theRectangle As New Rectangle(0, 0, iDrawWidth, iDrawHeight)
                ' 9:00 start angle
                e.TranslateTransform(0.0F, CSng(2 * theRectangle.Y + theRectangle.Height))
                e.RotateTransform(-90.0F)
                e.SmoothingMode = SmoothingMode.AntiAlias
                ' Start at 0, continue to the value dictated by the bar position (play location)
                e.FillPie(brsh1, theRectangle, 0, intDegrees)
                e.FillPie(brsh2, theRectangle, intDegrees, 360 - intDegrees)
                e.DrawPie(pen1, theRectangle, intDegrees, 1)
            End If
        End If

        ' Clean up
        clr1 = Nothing
        clr2 = Nothing
        brsh1.Dispose()
        brsh1 = Nothing
        brsh2.Dispose()
        brsh2 = Nothing
        pen1.Dispose()
        pen1 = Nothing
    End Sub

    Dim POP_Bug_Start As Date = Nothing
    Dim POP_Bug_End As Date = Nothing
    Dim myDB As New clsDBLogger
    Dim sLastPathPassedTo3D As String = ""
    Dim mySwitcherMode As Boolean = False
    Dim myLocked As Boolean = False
    Dim my_Display_Name As String = ""
    Dim myID_Color As Integer = 0
    Dim myOffsetX As Integer = 0
    Dim myVideoResizeMethod As VideoResizeOptions = VideoResizeOptions.StretchToFit
    Dim myOverlayResizeMethod As OverlayResizeOptions = OverlayResizeOptions.NoResize
    Dim _BGStop2Level As StopClipMethod = StopClipMethod.FadeToTransparent
    Dim _FGStop2Level As StopClipMethod = StopClipMethod.FadeToTransparent
    Dim _LiveSource As Live_Sources = Live_Sources.PGM
    Dim BGVPlaylist As New clsPlaylist
    Dim BGV_AccululatedCounter As Double = 0.0
    Dim FGVPlaylist As New clsPlaylist
    Dim FGV_AccululatedCounter As Double = 0.0
    Dim FGVTransitionName As String = "Crossfade"
    Dim FGVTransitionCurve As String = "InCubic"
    Dim FGVTransitionDuration As Double = 0.5
    Dim BG_BugPlaylist As New clsPlaylist
    Dim BG_BUG_AccululatedCounter As Integer = 0
    Dim BG_BugTransitionName As String = "Crossfade"
    Dim BG_BugTransitionCurve As String = "InCubic"
    Dim BG_BugTransitionDuration As Double = 0.5
    Dim FG_BugPlaylist As New clsPlaylist
    Dim FG_BUG_AccululatedCounter As Integer = 0
    Dim FG_BugTransitionName As String = "Crossfade"
    Dim FG_BugTransitionCurve As String = "InCubic"
    Dim FG_BugTransitionDuration As Double = 0.5
    Dim _ForegroundGfxTemplate As New clsGFXTemplate
    Dim _BackgroundGfxTemplate As New clsGFXTemplate
    Dim bBusyDrawingFG As Boolean = False
    Dim bBusyDrawingBG As Boolean = False
    Dim gfxBG As Graphics = Nothing
    ''' <summary>
    ''' One worker per layer. IsBusy allows only one database write in flight per layer at a time.
    ''' </summary>
    Dim db_BG_bgWorker As New System.ComponentModel.BackgroundWorker
    Dim db_FG_bgWorker As New System.ComponentModel.BackgroundWorker

End Class
