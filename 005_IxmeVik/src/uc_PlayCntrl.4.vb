' Builds a clip option object for one media file and hands it to the frmUI.mvp player for the
' display selected by _3DIndex. PassMedia4_3D is the entry point. It checks the path and takes the
' upper-cased extension. It fills a glob_mvPlay2_ClipOption through the SetupClipOption_ helpers
' and records the stop method for the background or foreground side. It then dispatches by
' extension to Process_Video, Process_Image or Process_Template. Each Process_ routine pushes the
' next-clip settings to the player one call at a time, checking frmUI.aborting between calls, and
' the video and image routines then open the clip, either at once or at a target time. A manual
' call also cancels the playlist on the clip's layer, while playlist calls leave it running.
' Failures surface as a False return, most of them logged.
Imports DxPlay
Imports System.IO

Partial Public Class uc_PlayCntrl
    Inherits UserControl





#Region "#### CLASS USER CONTROLS DECLARATIONS FOR THE FORM MAIN PAGE ####"

#End Region


#Region "Passing Media to mvPlay2"

    ''' <summary>
    ''' Decides AutoStart, AutoClose and AutoRewind. A playlist call ignores the caller's bAutoStart
    ''' and AutoClose, while a manual call takes them as given.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistOrPreload(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean, ByVal PreLoadClip As Boolean, ByVal bAutoStart As Boolean, ByVal AutoClose As Boolean)

        ' Playlist item, not preloaded: start immediately but neither close nor rewind; a
        ' preloaded playlist item gets the same except that it does not start.
        If bCalledByPlayList = True And PreLoadClip = False Then
            myCO.AutoStart = True
            myCO.AutoClose = False
            myCO.AutoRewind = False
        ElseIf bCalledByPlayList = True And PreLoadClip = True Then
            myCO.AutoStart = False
            myCO.AutoClose = False
            myCO.AutoRewind = False
        ElseIf bCalledByPlayList = False And PreLoadClip = True Then
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
        Else
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
        End If


    End Sub

    ''' <summary>
    ''' Templates (".TMP") always get no resize, whatever ResizeMethod says.
    ''' </summary>
    Private Sub SetupClipOption_ResizeOption(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String, Optional ByVal ResizeMethod As Integer = 0)
        If FI = ".TMP" Then
            myCO.ResizeOption = _ResizeOptions._NoResize
        Else
            ' With bAllowBGResize set on this display, ResizeMethod 0 maps to Stretch, 6 to
            ' ZoomAndCrop and 7 to AutoZoom, and any other value, say 3, leaves ResizeOption as
            ' the new option object had it. With the flag clear, TileBestFit is used for every
            ' ResizeMethod.
            If Displays(Me._3DIndex).bAllowBGResize Then
                Select Case ResizeMethod
                    Case 0
                        myCO.ResizeOption = _ResizeOptions._Stretch
                    Case 6
                        myCO.ResizeOption = _ResizeOptions._ZoomAndCrop
                    Case 7
                        myCO.ResizeOption = _ResizeOptions._AutoZoom
                End Select
            Else
                myCO.ResizeOption = _ResizeOptions._TileBestFit
            End If
        End If


    End Sub

    ''' <summary>
    ''' Only a manual call reaches the playlist objects. The BG video playlist is on layer 2, the FG
    ''' video playlist on 7 and the BG bug playlist on 4.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistStop(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean)
        ' Playlist-driven calls skip this, so a playlist loading its own next item does not cancel
        ' itself. For a manual call, a layer other than 2, 7 or 4 touches no playlist.
        If Not bCalledByPlayList Then
            If myCO.Layer = 2 Then
                Me.BGVPlaylist.PlayList_Cancel = True
                Me.BGVPlaylist.RunningPlaylistMode = False
                Me.BGVPlaylist.PlaylistItems = Nothing
            ElseIf myCO.Layer = 7 Then
                Me.FGVPlaylist.PlayList_Cancel = True
                Me.FGVPlaylist.RunningPlaylistMode = False
                Me.FGVPlaylist.PlaylistItems = Nothing
            ElseIf myCO.Layer = 4 Then
                Me.BG_BugPlaylist.PlayList_Cancel = True
                Me.BG_BugPlaylist.RunningPlaylistMode = False
                Me.BG_BugPlaylist.PlaylistItems = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends the settings in myCO to the player for the clip's layer and then opens the video file.
    ''' A null myCO, or a null or empty path, transition name or curve, returns False before
    ''' anything is sent. The result is True only when the open call itself returns True.
    ''' </summary>
    Private Function Process_Video(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, Optional ByVal TimeOnTargetTicks As Long = 0) As Boolean

        ' check if we have all master values here, or return false
        If myCO Is Nothing Then Return False
        If sMediaPath Is Nothing OrElse [String].IsNullOrEmpty(sMediaPath) Then Return False
        If TransitionName Is Nothing OrElse [String].IsNullOrEmpty(TransitionName) Then Return False
        If TransitionCurve Is Nothing OrElse [String].IsNullOrEmpty(TransitionCurve) Then Return False
        ' A negative duration is replaced by 1.0, so -0.5 becomes 1.0; zero passes through
        ' unchanged.
        If TransitionDuration < 0.0 Then
            TransitionDuration = 1.0
        End If
        ' CurrentMediaType is set before any player call, so it already reads Video even if a
        ' later step fails.
        Me.CurrentMediaType = MediaType.Video
        Try
            ' access a property to check if the class myCO is ok 
            Dim test = myCO.Layer
            test = myCO.AudioEnabled
            test = myCO.NumberOfLoops
            test = myCO.AutoStart
            test = myCO.AutoClose
            test = myCO.AutoRewind

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("unPlayCntrl[" & _3DIndex.ToString() & "]->Process_Video VIDEO Error rasied when referencing myCO class object : " & ex.Message & " " & sMediaPath, True)
            End If
            Return False
        End Try

        ' set options (value already assigned to myCO )
        Try

            ' frmUI.aborting is checked before each player call so a shutdown stops the sequence
            ' midway with False; calls already made are not undone here. The order is resize, clip
            ' options, transition, then easing curve.
            If frmUI.aborting() Then
                Return False
            End If
            ' 0 is Nearest Neighbor - when nonreal time
            frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, CInt(myCO.ResizeOption), 0)

            ' set Clip Options
            If frmUI.aborting() Then
                Return False
            End If
            ' NumberOfLoops is 1 for a single play and 0 when PassMedia4_3D was asked to loop.
            frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            If frmUI.aborting() Then
                Return False
            End If
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting() Then
                Return False
            End If

            ' Only the curve name varies; the three numeric curve parameters are always sent as
            ' 0.0.
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0.0, 0.0, 0.0)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Video Setting Options for Videos " & ex.Message.ToString() & " " & sMediaPath, True)
            End If
            Return False
        End Try

        ' ### FINALLY OPEN CLIP

        Dim failedToLoad As Boolean = False
        ' failedToLoad is set only in the catch below, which returns directly, so the final test
        ' in effect returns returnVal.
        Dim returnVal As Boolean = False


        Try
            ' A positive TimeOnTargetTicks is read as UTC ticks and converted to local time. A
            ' target already past is logged and moved to one second from now: with a target of
            ' 10:00:00 and a clock at 10:00:03, the clip is aimed at 10:00:04.
            If TimeOnTargetTicks > 0 Then
                Dim Time_As_UTC = New DateTime(TimeOnTargetTicks, DateTimeKind.Utc)
                Dim time_As_LOCAL = Time_As_UTC.ToLocalTime
                If time_As_LOCAL < Now Then
                    LOG.AddMSG("ucPLayCntrl: Process_Video: TimeOnTarget value is in the past. " + time_As_LOCAL.ToString, False)
                    time_As_LOCAL = Now.AddSeconds(1)
                End If
                ' 1 when we were open to starting the clip a little early
                Dim clipStartAlignment = CShort(0)
                ' 5 second max startup time before it is forced ahead of current time (should never get to 5 seconds)
                Dim maxStartupTime As Long = 5000

                ' maxStartupTime 5000 and alignment 0 go with the target time; zero or negative
                ' ticks use plain openClip instead.
                returnVal = frmUI.mvp.openClipTimeOnTarget(_3DIndex, myCO.Layer, sMediaPath, time_As_LOCAL, maxStartupTime, clipStartAlignment)
            Else
                returnVal = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            End If
            ' A False open is logged but not retried.
            If returnVal = False Then
                LOG.AddMSG("un_PlayCntrl[" & _3DIndex.ToString() & "]->Process_Video OpenClip returned FALSE ER1 " & sMediaPath, True)
            End If

        Catch ex As Exception
            Dim s As String = "ucPlayCntrl[" & _3DIndex.ToString() & "]->Process_Video->VIDEO ERROR " & sMediaPath
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                s = s & ex.Message.ToString()
            End If
            LOG.AddMSG(s, True)
            failedToLoad = True
            Return False
        End Try


        If failedToLoad = True Or returnVal = False Then
            Return False
        Else
            Return True
        End If


    End Function
    ''' <summary>
    ''' Same checks and open path as Process_Video, with two differences. The resize option is sent
    ''' last instead of first. An exception while opening is recorded in failedToLoad and falls
    ''' through to the final test rather than returning at once.
    ''' </summary>
    Private Function Process_Image(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, Optional ByVal TimeOnTargetTicks As Long = 0) As Boolean
        ' check if we have all master values here, or return false
        If myCO Is Nothing Then Return False
        If sMediaPath Is Nothing OrElse [String].IsNullOrEmpty(sMediaPath) Then Return False
        If TransitionName Is Nothing OrElse [String].IsNullOrEmpty(TransitionName) Then Return False
        If TransitionCurve Is Nothing OrElse [String].IsNullOrEmpty(TransitionCurve) Then Return False
        If TransitionDuration < 0.0 Then
            TransitionDuration = 1.0
        End If
        Me.CurrentMediaType = MediaType.Picture
        Try
            ' access a property to check if the class myCO is ok 
            Dim test = myCO.Layer
            test = myCO.AudioEnabled
            test = myCO.NumberOfLoops
            test = myCO.AutoStart
            test = myCO.AutoClose
            test = myCO.AutoRewind

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("unPlayCntrl[" & _3DIndex.ToString() & "]->PassMedia4_3D IMAGE Error rasied when referencing myClipOpt class object : " & ex.Message, True)
                Return False
            End If

        End Try

        ' set options (value already assigned to myCO )
        Try

            ' set Clip Options
            If frmUI.aborting() Then
                Return False
            End If
            frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)
            If frmUI.aborting() Then
                Return False
            End If
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting() Then
                Return False
            End If
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0.0, 0.0, 0.0)

            If frmUI.aborting Then
                Return False
            End If

            ' 0 is Nearest Neighbor - when nonreal time
            frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, CInt(myCO.ResizeOption), 0)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("un_PlayCntrl[" & _3DIndex.ToString() & "]->Process_Image PassMedia4_3D Error Setting Clip Options " & ex.Message, True)
            End If
            Return False
        End Try

        ' ### FINALLY OPEN CLIP

        Dim failedToLoad As Boolean = False
        Dim returnVal As Boolean = False

        Try

            ' If Using OpenClipAtGivenTime set up 
            If TimeOnTargetTicks > 0 Then
                Dim Time_As_UTC = New DateTime(TimeOnTargetTicks, DateTimeKind.Utc)
                Dim time_As_LOCAL = Time_As_UTC.ToLocalTime
                ' Unlike the video path, a past target is logged with the second LOG.AddMSG
                ' argument True, together with how many seconds behind it was, before being moved
                ' to one second ahead.
                If time_As_LOCAL < Now Then
                    Dim difference As TimeSpan = Now - time_As_LOCAL
                    LOG.AddMSG("ucPlayCntrl: Process_Image: TimeOnTarget value is in the past. " + time_As_LOCAL.ToString + " Current Time is " + Now.ToString + " Difference is " + CStr(difference.TotalSeconds) + " Seconds.", True)
                    time_As_LOCAL = Now.AddSeconds(1)
                End If
                ' 1 when we were open to starting the clip a little early
                Dim clipStartAlignment = CShort(0)
                ' 5 second max startup time before it is forced ahead of current time (should never get to 5 seconds)
                Dim maxStartupTime As Long = 5000

                returnVal = frmUI.mvp.openClipTimeOnTarget(_3DIndex, myCO.Layer, sMediaPath, time_As_LOCAL, maxStartupTime, clipStartAlignment)
            Else
                returnVal = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            End If
            If returnVal = False Then
                LOG.AddMSG("un_PlayCntrl[" & _3DIndex.ToString() & "]->Process_Image OpenClip returned FALSE ER1", True)
            End If

        Catch ex As Exception
            Dim s As String = "ucPlayCntrl[" & _3DIndex.ToString() & "]->Process_Image->IMAGE ERROR "
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                s = s & ex.Message.ToString()
            End If
            LOG.AddMSG(s, True)

            ' Either an exception or a False open ends in False at the single result test below.
            failedToLoad = True
        End Try

        If failedToLoad = False And returnVal = True Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Prepares the layer for a template without opening any file. It sends no-resize, the
    ''' transition and the easing curve but no clip options; PassMedia4_3D loads the template
    ''' through PassTemplateXML only when this returns True.
    ''' </summary>
    Private Function Process_Template(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double) As Boolean
        ' check if we have all master values here, or return false
        If myCO Is Nothing Then Return False
        If sMediaPath Is Nothing OrElse [String].IsNullOrEmpty(sMediaPath) Then Return False
        If TransitionName Is Nothing OrElse [String].IsNullOrEmpty(TransitionName) Then Return False
        If TransitionCurve Is Nothing OrElse [String].IsNullOrEmpty(TransitionCurve) Then Return False

        If TransitionDuration < 0.0 Then
            TransitionDuration = 1.0
        End If

        ' Templates report Picture as their media type.
        Me.CurrentMediaType = MediaType.Picture


        ' set options (value already assigned to myCO )
        Try
            If frmUI.aborting() Then
                Return False
            End If

            ' 0 is Nearest Neighbor - when nonreal time
            If frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, _ResizeOptions._NoResize, 0) = False Then
                ' A False from the player is logged with the flag False and the sequence carries
                ' on; only an abort or an exception makes this routine fail.
                LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template->setNextClipResizeOption Returned FALSE " & sMediaPath, False)
            End If

            If frmUI.aborting() Then
                Return False
            End If

            If frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration) = False Then
                LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template->setNextClipTransition Returned FALSE " & sMediaPath, False)
            End If

            ' Layers 4 and 6 remember the last transition name, trimmed, in
            ' sLastUsedBGBugTransition and sLastUsedFGBugTransition; it is stored even when
            ' setNextClipTransition has just returned False.
            If myCO.Layer = 4 Then
                sLastUsedBGBugTransition = TransitionName.Trim
            ElseIf myCO.Layer = 6 Then

                sLastUsedFGBugTransition = TransitionName.Trim
            End If

            If frmUI.aborting Then
                Return False
            End If
            If frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0.0, 0.0, 0.0) = False Then
                LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template->setNextClipEasingCurve Returned FALSE " & sMediaPath, False)
            End If

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template " & ex.Message.ToString(), False)
            End If
            Return False
        End Try

        ' Reaching here means every step ran without abort or exception, whatever the individual
        ' player calls returned.
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when the Process_ routine for the file's extension succeeds. A locked
    ''' control on a manual call, a missing file, no extension, an unknown extension or any
    ''' exception gives False.
    ''' </summary>
    Public Function PassMedia4_3D(ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, ByVal bLoop As Boolean, ByVal bCalledByPlayList As Boolean, ByVal bPlayOnBGLayer As Boolean, ByVal Log2POP_DB As Boolean, ByVal CallingBTN_ThumbnailPath As String,
                                     ByVal bAutoStart As Boolean, PreLoadClip As Boolean, AutoClose As Boolean, ByVal bRenderAudio As Boolean, Optional ByVal StopClipMethod As StopClipMethod = uc_PlayCntrl.StopClipMethod.FadeToTransparent,
                 Optional ByVal ResizeMethod As Integer = 0, Optional ByVal TimeOnTargetTicks As Long = 0) As Boolean

        ' Locked blocks only manual calls; playlist-driven calls pass through.
        If bCalledByPlayList = False And Locked = True Then
            Return False
        End If
        If glob_ProgramSettings.Debug = True Then
            LOG.AddMSG("PassMedia4_3D-> Passed File " & sMediaPath & " Loop " & bLoop & " CalledbyPL " & bCalledByPlayList & " onBGLayer " & bPlayOnBGLayer & Log2POP_DB & " AutoStart " & bAutoStart & " PreLoad " & PreLoadClip & " AutoClose " & AutoClose, False)
        End If

        If Not glob_FileExists(sMediaPath) Then
            LOG.AddMSG("Invalid Path : " & sMediaPath, True)
            Return False
        End If

        Dim FI As String = String.Empty
        Try
            ' GetExtension keeps the dot and is upper-cased so the Select below matches regardless
            ' of case: "clip.mp4" gives ".MP4". A path it cannot parse lands in the catch and
            ' becomes empty.
            FI = Path.GetExtension(sMediaPath).ToUpper
        Catch ex As Exception
            FI = String.Empty
        End Try

        ' A file with no extension, such as "clip", stops here.
        If String.IsNullOrWhiteSpace(FI) Then
            LOG.AddMSG("ucPlayCntrl:PassMedia4_3D - Could not find file extention from " & sMediaPath, True)
            Return False
        End If

        Dim returnvalue As Boolean = False
        Try
            Dim myClipOpt As glob_mvPlay2_ClipOption = New glob_mvPlay2_ClipOption
            ' SetupClipOption_Layer runs before SetupClipOption_PlaylistStop, which branches on
            ' myCO.Layer and so sees whatever layer this call leaves.
            SetupClipOption_Layer(myClipOpt, FI, bPlayOnBGLayer)
            myClipOpt.AudioEnabled = bRenderAudio

            ' bLoop False gives one play; True sends 0 loops to the player.
            If bLoop = False Then
                myClipOpt.NumberOfLoops = 1
            Else
                myClipOpt.NumberOfLoops = 0
            End If
            SetupClipOption_PlaylistOrPreload(myClipOpt, bCalledByPlayList, PreLoadClip, bAutoStart, AutoClose)
            SetupClipOption_ResizeOption(myClipOpt, FI, ResizeMethod)
            SetupClipOption_PlaylistStop(myClipOpt, bCalledByPlayList)

            ' The stop method is kept per side in _BGStop2Level or _FGStop2Level, overwriting the
            ' earlier value for that side; the other side's value is untouched.
            If bPlayOnBGLayer = True Then
                Me._BGStop2Level = StopClipMethod
            Else
                Me._FGStop2Level = StopClipMethod
            End If

            ' The helpers above run for every extension, so a manual call with, say, ".GIF" still
            ' cancels the layer's playlist and stores the stop method before falling to Case Else.
            Select Case FI

                Case ".AVI", ".MPG", ".WMV", ".MOV", ".MP4", ".MKV"
                    returnvalue = Me.Process_Video(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration, TimeOnTargetTicks)
                Case ".BMP", ".PNG", ".JPG", ".JPEG"
                    returnvalue = Me.Process_Image(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration, TimeOnTargetTicks)
                Case ".TMP"
                    returnvalue = Me.Process_Template(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)
                    ' PassTemplateXML runs only after Process_Template succeeded, with the same BG
                    ' and playlist flags.
                    If returnvalue Then
                        PassTemplateXML(sMediaPath, bPlayOnBGLayer, bCalledByPlayList)
                    End If

                ' Unknown extensions clear CurrentMediaType and leave returnvalue False.
                Case Else
                    Me.CurrentMediaType = MediaType.None
            End Select
            FI = Nothing
            myClipOpt = Nothing


        Catch ex As Exception
            ' Any exception from the helpers or the dispatch is logged and turned into False.
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                LOG.AddMSG("ucPlayCntrl->PassMedia4_3D : " & ex.Message.ToString, False)
            End If
            returnvalue = False
        End Try

        Return returnvalue

    End Function

#End Region

End Class
