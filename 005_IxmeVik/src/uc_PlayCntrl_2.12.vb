' Loads graphics templates from XML files into either the foreground or the background buffer,
' plays an optional foreground intro video, and records template durations on background workers.
' PassTemplateXML checks the path, deserializes the file into a new clsGFXTemplate and strips bad
' file paths. It then cancels any manually interrupted playlist and any earlier load on the same
' buffer before it awaits the buffer's loader. The overlay is drawn only if that load was not
' superseded. The foreground and background loads each keep their own CancellationTokenSource, so
' a load on one buffer never cancels a load on the other. The two DoWork handlers validate a
' two-item argument array before calling db_AddRecord, and one completion handler logs the outcome
' of both workers.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Collections.Concurrent
Imports System.Threading
Imports Newtonsoft

Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl
#Region "Declarations"
#Region "Classes"
    ''' <summary>
    ''' Holds the state of one template playlist. PassTemplateXML reads RunningPlaylistMode on the
    ''' FG_BugPlaylist and BG_BugPlaylist instances, and when a template is loaded by hand it clears
    ''' PlaylistItems and sets PlayList_Cancel so that playlist stops.
    ''' </summary>
    Private Class clsPlaylist
        Private myPLPath As String = ""
        Private myCurrentPLItem As Integer
        Private myPLCancel As Boolean
        Private myRunningPL As Boolean                  'Sets that the playlist is playing
        Private myPLLoop As Boolean                     'Sets that the playlist will loop
        Private myFade As Boolean
        Private bPLRenderAudio As Boolean = True        '*****RENDER_AUDIO  
        Private bPLResize As _ResizeOptions = _ResizeOptions._Stretch
        Private myTimingRole As clsPlayFile2XML.PlaylistTimingRole = IxmeVik.clsPlayFile2XML.PlaylistTimingRole.Independant
        Private TimeSRC As Integer = -1

        ''' <summary>
        ''' A public array field rather than a property; PassTemplateXML sets it to Nothing when a
        ''' manual load abandons the playlist.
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
            Set(value As Integer)
                TimeSRC = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Pairs one graphics element with the text resolved for it and a flag saying whether it still
    ''' has to be rendered.
    ''' </summary>
    Private Class ElementRenderInfo
        Public Element As IxmeVik.clsGFXElement
        Public ResolvedText As String
        Public NeedsRender As Boolean
    End Class
    '********************************************************************************************************************************
    'NOTE - Wallpapers need to be scaled down to render
    Private Async Function PassTemplateXML(FilePath As String, bShowOnBackground As Boolean, Optional bCalledByPlaylist As Boolean = False) As Task
        ' Validation failures are logged and return early before any buffer is touched, so
        ' whatever template is already showing stays in place.
        Dim tmpGFX As clsGFXTemplate = Nothing
        Dim ct As CancellationToken
        '********************************************************************************************************
        'STEP-1 - check that the file path is valid
        '********************************************************************************************************
        FilePath = FilePath.Trim
        ' The path is trimmed first, so a path made only of spaces counts as empty and is rejected
        ' here.
        If String.IsNullOrEmpty(FilePath) Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PassTemplateXML FilePath is NULL", True)
            Return
        End If
        If Not glob_FileExists(FilePath) Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PassTemplateXML FilePath is INVALID", True)
            Return
        End If
        '********************************************************************************************************
        'STEP-2 - Deserialize the XML file into a temporary XML 
        '********************************************************************************************************
        tmpGFX = New clsGFXTemplate
        ' DeSerializeXmlData fills the new tmpGFX; a False result ends the load.
        If Not DeSerializeXmlData(FilePath, tmpGFX) Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PassTemplateXML DeSerializeXmlData FAILED", True)
            Return
        End If
        If tmpGFX Is Nothing Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PassTemplateXML tmpGFX is NULL", True)
            Return
        End If
        ' Bad file paths are stripped before either buffer loader sees the template, so the
        ' loaders work only with the cleaned paths.
        Call RemoveBadFilePaths_template(tmpGFX)
        '********************************************************************************************************
        'STEP-3 - Send the XML to the FG or BG buffers
        '********************************************************************************************************
        If bShowOnBackground Then GoTo LOAD_BG

        'This is being loaded indivudually to the FG buffer
        If Not bCalledByPlaylist Then
            ' Only a manual load stops the running playlist; playlist-driven calls pass
            ' bCalledByPlaylist True so the playlist does not cancel itself.
            If FG_BugPlaylist.RunningPlaylistMode Then
                FG_BugPlaylist.RunningPlaylistMode = False
                FG_BugPlaylist.PlaylistItems = Nothing
                FG_BugPlaylist.PlayList_Cancel = True
            End If
        End If
        'Load Foreground Bugs
        If _fgLoadCts IsNot Nothing Then _fgLoadCts.Cancel()
        ' The previous load's token is cancelled before a new source replaces it. The older,
        ' still-awaiting load then sees its token cancelled and returns without drawing, so only
        ' the newest load reaches Draw_FGOverlay.
        _fgLoadCts = New CancellationTokenSource()
        ct = _fgLoadCts.Token
        ' Only OperationCanceledException is swallowed, so cancellation ends quietly while any
        ' other exception still faults the returned task.
        Try
            Await Load_ForegroundBugs(tmpGFX, IO.Path.GetFileNameWithoutExtension(FilePath), ct)
            ' Example: load A is waiting on its intro video when load B starts. A's token is
            ' cancelled, A returns here without drawing, and B draws when it finishes.
            If ct.IsCancellationRequested Then
                Return
            Else
                Draw_FGOverlay()
            End If
        Catch ex As OperationCanceledException
        End Try
        ' Jumps past the background section so a foreground load never touches the background
        ' buffer.
        GoTo CLEANUP

' Reached only when bShowOnBackground is True; it mirrors the foreground steps using
' BG_BugPlaylist and _bgLoadCts.
LOAD_BG:
        'This is being loaded indivudually to the BG buffer
        If Not bCalledByPlaylist Then
            If BG_BugPlaylist.RunningPlaylistMode Then
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing
                BG_BugPlaylist.PlayList_Cancel = True
            End If
        End If
        'Load Background Bugs
        If _bgLoadCts IsNot Nothing Then _bgLoadCts.Cancel()
        _bgLoadCts = New CancellationTokenSource()
        ct = _bgLoadCts.Token
        Try
            ' Uses its own token source, so a foreground load started meanwhile cannot cancel this
            ' one.
            Await Load_BackgroundBugs(tmpGFX, IO.Path.GetFileNameWithoutExtension(FilePath), ct)
            If ct.IsCancellationRequested Then
                Return
            Else
                Draw_BGOverlay()
            End If
        Catch ex As OperationCanceledException
        End Try

        '********************************************************************************************************
        'STEP-4 CLEANUP
        '********************************************************************************************************
CLEANUP:
        FilePath = Nothing
        Return
    End Function
    ''' <summary>
    ''' Replaces the foreground template. The old template is removed first. If the new one has
    ''' elements, its wallpaper, scaler, live layer and background video are set up, the intro video
    ''' is awaited, the APNGs are loaded and the block-move timer is refreshed. The template is then
    ''' stored and the stop button is relabelled.
    ''' </summary>
    Private Async Function Load_ForegroundBugs(tmpGFX As clsGFXTemplate, TemplateName As String, ByVal ct As CancellationToken) As Task
        '********************************************************************************************************
        'Save a reference to the Foreground Bug Template
        '********************************************************************************************************
        If tmpGFX Is Nothing Then Return
        '********************************************************************************************************
        'Remove  the existing template 
        '********************************************************************************************************
        If _ForegroundGfxTemplate IsNot Nothing Then Call RemoveExisting_FGTemplate()
        '****************************************************************************************
        '***********************   
        'Load the new template
        '***********************   
        'Foreground Wallpapers
        '*** Dispose the current wallpaper
        '*** Load the new wallpaper
        '****************************************************************************************
        If tmpGFX.GfxElements Is Nothing OrElse tmpGFX.GfxElements.Length <= 0 Then GoTo LOAD_BUG
        tmpGFX.TemplateName = TemplateName

        SetExternalScalerWindow(tmpGFX.ScalerPreset)
        LoadTemplateWallpaper_FG(tmpGFX)
        ResizeLivelayer_FG(tmpGFX)
        ResizeBGVideo_FG(tmpGFX)
        '****************************************************************************************
        'Play the Intro Video
        '****************************************************************************************
        Await PlayIntroVideo_FG(tmpGFX, ct)
        If ct.IsCancellationRequested Then Exit Function
        '****************************************************************************************
        'STEP-3 : Load APNGs 
        '****************************************************************************************
        LoadAPNGs_FG(tmpGFX)
        '********************************************************************************
        'Update the Buffer Collection Tab if necessary
        '********************************************************************************
        frmUI.UcStatCrew1.tmrBlockMove.Enabled = False
        frmUI.UcStatCrew1.UpdateBlockIntervalValues()
        frmUI.UcStatCrew1.iLastPointer_Blocks = 1
        frmUI.UcStatCrew1.ApplyResultsBlockMove()
        frmUI.UcStatCrew1.tmrBlockMove.Enabled = True
' The stop button text is compared upper-cased with the template name, so reloading "Score" while
' the button shows "SCORE " counts as an existing bug and sets bThisIsANewFGBug to False.
LOAD_BUG:
        '****************************************************************************************
        'Foreground has been succesfully loaded.
        'store the name/location of the XML setup file in its corresponding button
        'set the corresponding  button as a STOP button
        '****************************************************************************************
        'find if this is a loading of a new bug or an existing one
        If cLblMBtn_Stop_FGBug.Text.Trim.ToUpper = UCase(TemplateName) Then
            'this is an existing bug
            bThisIsANewFGBug = False
        Else
            bThisIsANewFGBug = True
        End If
        ' The template becomes the current foreground template only here, after every loading step
        ' has finished without cancellation.
        _ForegroundGfxTemplate = tmpGFX
        tmpGFX = Nothing
        cLblMBtn_Stop_FGBug.ButtonType = cLblMediaButton.MediaButtonType.StopButton
        ' The button text written here is what the comparison above checks on the next load.
        SetLabelText_ThreadSafe(cLblMBtn_Stop_FGBug, TemplateName)
    End Function
    '**************************************************************************************
    'Play the foreground template intro video
    '************************************************************************************** 
    Private Async Function PlayIntroVideo_FG(tmpGFX As clsGFXTemplate, ByVal ct As CancellationToken) As Task
        ' Opens the template's intro video on the video channel and waits up to 5 seconds for it
        ' to start playing. Unless it loops, it then waits for it to end. A blank intro path goes
        ' to DO_LOOP_INTRO instead, and every wait also stops on abort or cancellation.
        If tmpGFX Is Nothing Then Exit Function
        If tmpGFX.BugIntroVideo.Trim = "" Then GoTo DO_LOOP_INTRO
        If frmUI.aborting Then Exit Function
        If ct.IsCancellationRequested Then Exit Function
        'CLOSE CLIP
        '******************
        If frmUI.mvp.getClipFileName(_3DIndex, _MediaFileType.VideoFile).Trim = "" Then GoTo OPEN_CLIP
        frmUI.mvp.closeClip(_3DIndex, _MediaFileType.VideoFile)
OPEN_CLIP:
        'check if video exists
        'OPEN clip
        '*******************
        If Not glob_FileExists(tmpGFX.BugIntroVideo.Trim) Then Exit Function
        If frmUI.aborting Then Exit Function
        If ct.IsCancellationRequested Then Exit Function

        frmUI.mvp.setNextClipResizeOption(_3DIndex, _MediaFileType.VideoFile, _ResizeOptions._Stretch, 0)
        Dim loopstate As Integer = 0
        ' loopstate is 0 for a looping intro and 1 for a non-looping one; it is passed as-is to
        ' setNextClipOptions.
        If tmpGFX.BugIntroVideoLoop = False Then loopstate = 1
        If frmUI.aborting Then Exit Function
        If ct.IsCancellationRequested Then Exit Function
        frmUI.mvp.setNextClipOptions(_3DIndex, _MediaFileType.VideoFile, True, loopstate, True, False, False)
        frmUI.mvp.openClip(_3DIndex, _MediaFileType.VideoFile, tmpGFX.BugIntroVideo)
        'wait up to 5-seconds for the video to start playing
        Dim openStart As Date = Now
        While Not ((Now >= openStart.AddSeconds(5)) Or (frmUI.mvp.getCurrentClipStatus(_3DIndex, _MediaFileType.VideoFile) = ClipStatus.PlayingClip) Or frmUI.aborting Or ct.IsCancellationRequested)
            Await Task.Delay(50)
        End While
        If (frmUI.aborting OrElse ct.IsCancellationRequested) Then Exit Function
        '******************************************************************************
        'wait for the video to play to the end
        '******************************************************************************
        If frmUI.mvp.getCurrentClipStatus(_3DIndex, _MediaFileType.VideoFile) <> ClipStatus.PlayingClip Then Exit Function
        ' A looping intro is left playing and control returns at once; only a non-looping intro is
        ' waited on.
        If tmpGFX.BugIntroVideoLoop Then Exit Function
        Dim Dur As Double = 0
        Dim startPos As Double = 0
        Dim endDate As Date
        If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
        Dur = frmUI.mvp.getClipDuration(_3DIndex, _MediaFileType.VideoFile, True)
        ' A zero or negative duration returns at once instead of entering the end-wait loop.
        If Not (Dur > 0) Then Exit Function
        If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
        startPos = frmUI.mvp.getClipPosition(_3DIndex, _MediaFileType.VideoFile, True)
        ' The wall-clock cap starts now, not from the current position. Example: Dur 12 and
        ' startPos 0 end the wait when the position reaches 11.5 s or 12 s have passed; with
        ' startPos 3, the cap is still 12 s of wall time.
        endDate = Now
        While Not ((Dur - startPos < 0.5) Or (Now > endDate.AddSeconds(Dur)) Or frmUI.aborting Or ct.IsCancellationRequested)
            If frmUI.aborting OrElse ct.IsCancellationRequested Then Exit Function
            ' The position is read before each delay, and the loop condition compares the
            ' remaining time against 0.5 s.
            startPos = frmUI.mvp.getClipPosition(_3DIndex, _MediaFileType.VideoFile, True)
            Await Task.Delay(50)
        End While
        Exit Function
' With no intro video, any clip left on the video channel is closed so it does not keep playing
' under the new template.
DO_LOOP_INTRO:
        'close the current video if necessary
        If frmUI.aborting Then Exit Function
        If ct.IsCancellationRequested Then Exit Function
        If frmUI.mvp.getClipFileName(_3DIndex, _MediaFileType.VideoFile).Trim = "" Then Exit Function
        frmUI.mvp.closeClip(_3DIndex, _MediaFileType.VideoFile)
    End Function

#End Region

    ''' <summary>
    ''' Expects e.Argument to be an Object array of exactly two items: a non-empty string file path
    ''' and a duration greater than zero. Each failed check sets Cancel and an "ERROR:" result;
    ''' otherwise db_AddRecord runs and the result starts with "OK:".
    ''' </summary>
    Private Sub db_BG_bgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles db_BG_bgWorker.DoWork
        Dim args As Object()
        If e Is Nothing Then Exit Sub
        If e.Argument Is Nothing Then Exit Sub
        ' CType throws if the argument is not an Object array; the exception is caught and turned
        ' into Nothing so the next check reports it.
        Try : args = CType(e.Argument, Object())
        Catch ex As Exception
            args = Nothing
        End Try
        If args Is Nothing Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were passed NULL"
            Exit Sub
        End If
        If args.Length <> 2 Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length = 2"
            Exit Sub
        End If
        If args(0) Is Nothing OrElse args(1) Is Nothing Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING"
            Exit Sub
        End If
        Dim Arg_XML_FilePath As String = ""
        Dim ERR As Boolean = False
        Dim Arg_Dur As Double
        ' CType uses Visual Basic conversion, so a non-string value such as the integer 5 becomes
        ' "5" rather than failing.
        Try : Arg_XML_FilePath = CType(args(0), String)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING"
            ERR = True
        End Try
        If ERR Then Exit Sub
        Arg_Dur = 0
        ' A numeric string such as "12.5" converts to a Double, while non-numeric text throws and
        ' is reported as an error.
        Try : Arg_Dur = CType(args(1), Double)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS() were not length"
            ERR = True
        End Try
        If ERR Then Exit Sub
        ' Both conditions must hold: ("", 10) and ("x", 0) are both rejected.
        If Not (Arg_XML_FilePath <> "" And Arg_Dur > 0) Then
            e.Cancel = True
            e.Result = "ERROR:db_BG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0"
            Exit Sub
        End If
        Me.db_AddRecord(Arg_XML_FilePath, Arg_Dur)
        e.Cancel = False
        e.Result = "OK:ucPlayCntrl->db_BG_bgWorker COMPLETE for " & Me._3DIndex.ToString
    End Sub
    ''' <summary>
    ''' Does the same validation as the background worker, but names the first argument TemplateName
    ''' before passing it to db_AddRecord.
    ''' </summary>
    Private Sub db_FG_bgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles db_FG_bgWorker.DoWork
        Dim args As Object()
        If e Is Nothing Then Exit Sub
        If e.Argument Is Nothing Then Exit Sub
        Try : args = CType(e.Argument, Object())
        Catch ex As Exception
            args = Nothing
        End Try
        If args Is Nothing Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS() were passed NULL"
            Exit Sub
        End If
        If args.Length <> 2 Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS() were not length = 2"
            Exit Sub
        End If
        If args(0) Is Nothing OrElse args(1) Is Nothing Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0 or 1) were NOTHING"
            Exit Sub
        End If
        Dim TemplateName As String = ""
        Dim ERR As Boolean = False
        Dim Arg_Dur As Double
        Try : TemplateName = CType(args(0), String)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to STRING"
            ERR = True
        End Try
        If ERR Then Exit Sub
        Arg_Dur = 0
        Try : Arg_Dur = CType(args(1), Double)
        Catch ex As Exception
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) Could not be converted to DBL"
            ERR = True
        End Try
        If ERR Then Exit Sub
        If Not (TemplateName <> "" And Arg_Dur > 0) Then
            e.Cancel = True
            e.Result = "ERROR:db_FG_bgworker->Dowork-> ARGS(0) was either NULL or Arg_Dur was < 0"
            Exit Sub
        End If
        Me.db_AddRecord(TemplateName, Arg_Dur)
        e.Cancel = False
        e.Result = "OK:ucPlayCntrl->db_FG_bgworker COMPLETE for " & Me._3DIndex.ToString
    End Sub
    ''' <summary>
    ''' Shared by both workers. It logs a worker exception or a cancellation, then splits a string
    ''' result on ':' and logs the message part only when the prefix is "ERROR". An "OK:" result is
    ''' ignored.
    ''' </summary>
    Private Sub db_bgWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles db_BG_bgWorker.RunWorkerCompleted, db_FG_bgWorker.RunWorkerCompleted
        If e Is Nothing Then Exit Sub
        If e.Error IsNot Nothing Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->db_bgWorker FAILED for " & Me._3DIndex.ToString & " " & e.Error.Message, True)
            Exit Sub
        End If
        If e.Cancelled Then
            If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->db_bgWorker CANCELLED for " & Me._3DIndex.ToString, True)
            Exit Sub
        End If
        If e.Result Is Nothing Then Exit Sub
        Dim Result As String
        ' TryCast gives Nothing for a non-string result instead of throwing, which ends the
        ' handler at the next check.
        Try : Result = TryCast(e.Result, String)
        Catch ex As Exception
            Result = Nothing
        End Try
        If Result Is Nothing Then Exit Sub
        If Result.Contains(":") Then
            Dim ResultDATA() As String = Result.Split(":"c)
            If ResultDATA Is Nothing Then Exit Sub
            ' Only a result with exactly one colon is handled; a message that itself holds a colon
            ' splits into three parts and is not logged.
            If ResultDATA.Length <> 2 Then Exit Sub
            Select Case ResultDATA(0)
                Case "ERROR"
                    If LOG IsNot Nothing Then LOG.AddMSG(ResultDATA(1), True)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Toggles the control's Locked state on each click of the lock picture.
    ''' </summary>
    Private Sub picLock_Click(sender As Object, e As System.EventArgs) Handles picLock.Click
        If Me.Locked Then
            Me.Locked = False
        Else
            Me.Locked = True
        End If
    End Sub

    Private Sub lblClipPositionBV_Click(sender As Object, e As System.EventArgs) Handles lblClipPositionBV.Click

    End Sub

    ''' <summary>
    ''' This tick handler, and the two below it, only disable their own timer, so each fires at most
    ''' once per enabling.
    ''' </summary>
    Private Sub tmrDraw_FGOverlay_Tick(sender As System.Object, e As System.EventArgs) Handles tmrDraw_FGOverlay.Tick
        tmrDraw_FGOverlay.Enabled = False
    End Sub

    Private Sub tmrTOD_Date_VBLs_Tick(sender As System.Object, e As System.EventArgs) Handles tmrTOD_Date_VBLs.Tick
        tmrTOD_Date_VBLs.Enabled = False
    End Sub

    Private Sub tmrDraw_BGOverlay_Tick(sender As System.Object, e As System.EventArgs) Handles tmrDraw_BGOverlay.Tick
        tmrDraw_BGOverlay.Enabled = False
    End Sub

#End Region
End Class
