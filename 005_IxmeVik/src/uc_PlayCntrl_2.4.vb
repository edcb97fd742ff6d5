' Turns a request to show a media file on one display into calls on the player held by frmUI.mvp.
' PassMedia4_3D checks the file and its extension and fills a fresh glob_mvPlay2_ClipOption
' through the SetupClipOption helpers. It records the stop method for the background or foreground
' level, then hands the option object to Process_Video, Process_Image or Process_Template
' according to the extension. Each Process routine validates its inputs, sets CurrentMediaType and
' pushes the next-clip settings for the layer; for video and images it also opens the clip,
' optionally at a time on target. Every player call is addressed by _3DIndex and the option's
' Layer, so the layer must be chosen before anything reads it.
Imports mvPlay25.mvPlay25
Imports System.Runtime.InteropServices
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Threading


Partial Public Class uc_PlayCntrl_2
    Inherits UserControl

#Region "API STUFF"
#End Region 'END of API STUFF

#Region "CLASSES"
#End Region 'End of Classes

#Region "CLASS INSTANTIATIONS"

#End Region 'END of CLASS INSTANTIATIONS

#Region "Helper routines"

#Region "Processing Helper routines"

    ''' <summary>
    ''' Chooses how the next clip is scaled. Templates (.TMP) get no resize; otherwise the display's
    ''' bAllowBGResize flag decides whether ResizeMethod is honoured or tiling is forced. Only 0, 6
    ''' and 7 are mapped. With resizing allowed, a value such as 3 matches no Case and leaves
    ''' myCO.ResizeOption as the option object already held it. FI is compared as the upper-case
    ''' extension with its dot, which is how PassMedia4_3D passes it.
    ''' </summary>
    Private Sub SetupClipOption_ResizeOption(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String, Optional ResizeMethod As Integer = 0)
        If FI = ".TMP" Then
            myCO.ResizeOption = _ResizeOptions._NoResize
        Else
            ' Displays is indexed by this control's _3DIndex, so this flag is a per-display
            ' setting that overrides whatever the caller asked for.
            If Displays(_3DIndex).bAllowBGResize = True Then
                Select Case ResizeMethod
                    Case 0 ' nothing / stretch
                        myCO.ResizeOption = _ResizeOptions._Stretch
                    Case 6  ' zoom & crop to fill screen ... aka scale to width, cutting off top and bottom if needed
                        myCO.ResizeOption = _ResizeOptions._ZoomAndCrop
                    Case 7  ' zoom to best fit fill screen, but keep aspect ratio
                        myCO.ResizeOption = _ResizeOptions._AutoZoom
                End Select
            Else
                myCO.ResizeOption = _ResizeOptions._TileBestFit ' Display setting overrides param setting.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads myCO.Layer, so it must run after the layer has been chosen; PassMedia4_3D calls it
    ''' last among the setup helpers, just before dispatching to a Process routine.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistStop(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean)
        ' A direct play cancels only the playlist tied to layer 2, 7 or 4 and drops its queued
        ' items. Any other layer leaves every playlist running.
        If bCalledByPlayList = False Then ' If cancelflag is set then a single clip play has been requested.  
            ' The active playlist needs to be cancelled else it may try to process another clip with in the PL array which will in turn trigger the single clip to stop.
            If myCO.Layer = 2 Then
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing
            ElseIf myCO.Layer = 7 Then
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlaylistItems = Nothing
            ElseIf myCO.Layer = 4 Then
                BG_BugPlaylist.PlayList_Cancel = True
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Configures and opens a video clip on myCO.Layer and reports whether the player accepted the
    ''' open call. A Nothing or empty path, transition name or curve fails at once. A negative
    ''' duration becomes 1, while 0 is kept as given. CurrentMediaType is set to Video before any
    ''' player call, so it stays Video even when a later step fails.
    ''' </summary>
    Private Function Process_Video(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, Optional ByVal TimeOnTargetTicks As Long = 0) As Boolean
        If myCO Is Nothing Then Return False
        If sMediaPath Is Nothing Then Return False
        If String.IsNullOrEmpty(sMediaPath) Then Return False
        If TransitionName Is Nothing Then Return False
        If String.IsNullOrEmpty(TransitionName) Then Return False
        If TransitionCurve Is Nothing Then Return False
        If String.IsNullOrEmpty(TransitionCurve) Then Return False
        If TransitionDuration < 0D Then TransitionDuration = 1

        CurrentMediaType = MediaType.Video
        Dim bError As Boolean
        Dim bValue As Boolean

        ' Reads each option property the player calls below depend on. This way a fault in the
        ' option object is logged and turned into False before any next-clip setting reaches the
        ' player.
        Try
            With myCO ' Just to test for error, NOP
                Dim tstLayer = .Layer
                Dim tstAudioEnabled = .AudioEnabled
                Dim tstNumberOfLoops = .NumberOfLoops
                Dim tstAutoStart = .AutoStart
                Dim tstAutoClose = .AutoClose
                Dim tstAutoRewind = .AutoRewind
            End With
        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("unPlayCntrl[" & _3DIndex.ToString() & "]->Process_Video VIDEO Error rasied when referencing myCO class object : " & ex.Message & " " & sMediaPath, True)
            End If
            Return False
        End Try

        ' The four next-clip settings go to the player in the order resize, clip options,
        ' transition, easing. An abort check comes before each one, so a shutdown can stop the
        ' sequence part-way, leaving earlier settings applied, and return False. The Boolean
        ' results held in success don't change the outcome; only an exception does.
        Try
            ' Set Clip DISPLAY NON-STANDARD GENERIC options
            If frmUI.aborting() Then
                Return False
            End If

            Dim success As Boolean = frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, myCO.ResizeOption, 0)

            ' Set VIDEO Enabled
            If frmUI.aborting() Then
                Return False
            End If

            success = frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            'Set Clip transition
            If frmUI.aborting() Then
                Return False
            End If

            success = frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting() Then
                Return False
            End If

            success = frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0.0, 0.0, 0.0)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Video Setting Options for Videos " & ex.Message.ToString() & " " & sMediaPath, True)
            End If
            Return False ' Dont update the label text
        End Try

        bError = False
        bValue = False
        Try
            ' TimeOnTargetTicks is read as a UTC tick count and converted to local time, because
            ' the comparisons below use Now. A target in the past, or 5 seconds or more ahead, is
            ' replaced by one second from now. For example, a target 8 s ahead becomes now + 1 s,
            ' while one 3 s ahead is kept. A value of 0 or less skips scheduling and opens the
            ' clip straight away.
            If TimeOnTargetTicks > 0 Then
                Dim dtInUtc As DateTime = New Date(TimeOnTargetTicks, DateTimeKind.Utc)
                Dim dtTimeOnTarget As DateTime = dtInUtc.ToLocalTime
                Dim nLeadTimeMS As Long = 5000       ' 5 seconds
                Dim nPosition As Short = 0  ' This position should always be 0.  Only single event are pre-loaded.

                If dtTimeOnTarget < Now Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl: Process_Video: TimeOnTarget value is in the past. " & dtTimeOnTarget.ToString, False)
                    dtTimeOnTarget = Now.AddSeconds(1) ' Push out time on target value so the pre-load will have time to complete.
                ElseIf dtTimeOnTarget >= Now.AddMilliseconds(nLeadTimeMS) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl: Process_Video: TimeOnTarget value is to far in the future. Max leadtime is now + 5 seconds. " & dtTimeOnTarget.ToString, False)
                    dtTimeOnTarget = Now.AddSeconds(1) ' Push out time on target value so the pre-load will have time to complete.
                End If
                ' Preloads the clip with the 5000 ms lead time at queue position 0, so the player
                ' has the clip ready when the adjusted target time arrives.
                bValue = frmUI.mvp.openClipTimeOnTarget(_3DIndex, myCO.Layer, sMediaPath, dtTimeOnTarget, nLeadTimeMS, nPosition)
            Else
                bValue = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            End If
            If bValue = False Then
                If LOG IsNot Nothing Then LOG.AddMSG("un_PlayCntrl[" & _3DIndex.ToString() & "]->Process_Video OpenClip returned FALSE ER1 " & sMediaPath, True)
            End If

        Catch ex As Exception
            Dim sTmp As String = "ucPlayCntrl[" & _3DIndex.ToString() & "]->Process_Video->VIDEO ERROR " & sMediaPath
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then sTmp += ex.Message.ToString()
            If LOG IsNot Nothing Then LOG.AddMSG(sTmp, True)
            bError = True
            Return False ' Dont update the label text
        End Try

        ' bError is only set inside the Catch, which already returns, so this block reduces to
        ' returning bValue from the open call.
        If bError = False Then
            If bValue = False Then ' openClip ER1 error
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Follows the same flow as Process_Video for still images, with CurrentMediaType set to
    ''' Picture. The resize option is sent last here, after the easing curve, whereas Process_Video
    ''' sends it first. The inputs are validated and a negative duration is replaced in the same
    ''' way.
    ''' </summary>
    Private Function Process_Image(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, Optional ByVal TimeOnTargetTicks As Long = 0) As Boolean

        If myCO Is Nothing Then Return False
        If sMediaPath Is Nothing Then Return False
        If String.IsNullOrEmpty(sMediaPath) Then Return False
        If TransitionName Is Nothing Then Return False
        If String.IsNullOrEmpty(TransitionName) Then Return False
        If TransitionCurve Is Nothing Then Return False
        If String.IsNullOrEmpty(TransitionCurve) Then Return False
        If TransitionDuration < 0D Then TransitionDuration = 1

        CurrentMediaType = MediaType.Picture
        Dim bError As Boolean
        Dim bValue As Boolean

        Try
            With myCO ' Just to test for error, NOP
                Dim tstLayer = .Layer
                Dim tstAudioEnabled = .AudioEnabled
                Dim tstNumberOfLoops = .NumberOfLoops
                Dim tstAutoStart = .AutoStart
                Dim tstAutoClose = .AutoClose
                Dim tstAutoRewind = .AutoRewind
            End With
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("unPlayCntrl[" & _3DIndex.ToString() & "]->PassMedia4_3D IMAGE Error rasied when referencing myClipOpt class object : " & ex.Message, True)
                    Return False
                End If
            End If
        End Try

        ' Set Clip DISPLAY NON-STANDARD GENERIC options
        Try
            ' An abort check precedes each of the four settings, so an abort mid-way leaves the
            ' earlier settings applied to the layer and returns False without opening anything.
            If frmUI.aborting() Then
                Return False
            End If

            Dim success As Boolean = frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            If frmUI.aborting() Then
                Return False
            End If

            success = frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting() Then
                Return False
            End If

            success = frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0.0, 0.0, 0.0)

            If frmUI.aborting() Then
                Return False
            End If

            success = frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, myCO.ResizeOption, 0)

        Catch ex As Exception
            If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                If LOG IsNot Nothing Then LOG.AddMSG("un_PlayCntrl[" & _3DIndex.ToString() & "]->Process_Image PassMedia4_3D Error Setting Clip Options " & ex.Message, True)
            End If
            Return False ' Dont update the label text
        End Try

        ' Open Clip

        bError = False
        bValue = False
        Try
            ' Applies the same time-on-target rule as Process_Video: a past target, or one at
            ' least 5 s ahead, becomes now + 1 s before the preload call.
            If TimeOnTargetTicks > 0 Then
                Dim dtInUtc As DateTime = New Date(TimeOnTargetTicks, DateTimeKind.Utc)
                Dim dtTimeOnTarget As DateTime = dtInUtc.ToLocalTime
                Dim nLeadTimeMS As Long = 5000       ' 5 seconds
                Dim nPosition As Short = 0  ' This position should always be 0.  Only single event are pre-loaded.

                If dtTimeOnTarget < Now Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl: Process_Image: TimeOnTarget value is in the past. " & dtTimeOnTarget.ToString, False)
                    dtTimeOnTarget = Now.AddSeconds(1) ' Push out time on target value so the pre-load will have time to complete.
                ElseIf dtTimeOnTarget >= Now.AddMilliseconds(nLeadTimeMS) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPLayCntrl: Process_Image: TimeOnTarget value is to far in the future. Max leadtime is now + 5 seconds. " & dtTimeOnTarget.ToString, False)
                    dtTimeOnTarget = Now.AddSeconds(1) ' Push out time on target value so the pre-load will have time to complete.
                End If
                bValue = frmUI.mvp.openClipTimeOnTarget(_3DIndex, myCO.Layer, sMediaPath, dtTimeOnTarget, nLeadTimeMS, nPosition)
            Else
                bValue = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            End If

            If bValue = False Then
                If LOG IsNot Nothing Then LOG.AddMSG("un_PlayCntrl[" & _3DIndex.ToString() & "]->Process_Image OpenClip returned FALSE ER1", True)
            End If

        Catch ex As Exception
            Dim sTmp As String = "ucPlayCntrl[" & _3DIndex.ToString() & "]->Process_Image->IMAGE ERROR "
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then sTmp += ex.Message.ToString()
            End If
            If LOG IsNot Nothing Then LOG.AddMSG(sTmp, True)
            bError = True
            Return False ' Dont update the label text
        End Try

        ' Like Process_Video, this returns True only when no exception occurred and the open
        ' call succeeded.
        If bError Then
            Return False
        Else
            Return bValue
        End If

    End Function

    ''' <summary>
    ''' Prepares the layer for a template, which plays through the blank background clip while the
    ''' browser code does the rendering. Unlike the other Process routines, it opens no clip and
    ''' takes no time on target; PassMedia4_3D calls PassTemplateXML only after this returns True. A
    ''' False from any player setter is logged and skipped, so only an abort or an exception
    ''' produces False.
    ''' </summary>
    Private Function Process_Template(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double) As Boolean
        If myCO Is Nothing Then Return False
        If sMediaPath Is Nothing Then Return False
        If String.IsNullOrEmpty(sMediaPath) Then Return False
        If TransitionName Is Nothing Then Return False
        If String.IsNullOrEmpty(TransitionName) Then Return False
        If TransitionCurve Is Nothing Then Return False
        If String.IsNullOrEmpty(TransitionCurve) Then Return False
        If TransitionDuration < 0D Then TransitionDuration = 1

        CurrentMediaType = MediaType.Picture

        ' Set Clip DISPLAY NON-STANDARD GENERIC options
        ' Just uses blank bg clip.  All the work gets done by the CEF code.
        Try

            If frmUI.aborting() Then
                Return False
            End If

            ' Passes _AutoFit regardless of myCO.ResizeOption. As a result, the _NoResize that
            ' SetupClipOption_ResizeOption stored for .TMP does not reach the player from this
            ' routine.
            If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, _ResizeOptions._AutoFit, 0) Then
                If LOG IsNot Nothing Then LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template->setNextClipResizeOption Returned FALSE " & sMediaPath, False)
            End If

            If frmUI.aborting() Then
                Return False
            End If

            If Not frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration) Then
                If LOG IsNot Nothing Then LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template->setNextClipTransition Returned FALSE " & sMediaPath, False)
            End If

            ' identify last accessed layer and set effect accordingly.
            If myCO.Layer = 4 Then ' BG Bug Layer
                ' Remembers the trimmed transition name per bug layer, 4 for background and 6 for
                ' foreground; any other layer records nothing here.
                sLastUsedBGBugTransition = TransitionName.Trim()
            ElseIf myCO.Layer = 6 Then ' FG Bug Layer
                sLastUsedFGBugTransition = TransitionName.Trim()
            End If

            If frmUI.aborting() Then
                Return False
            End If
            If frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0.0, 0.0, 0.0) = False Then
                If LOG IsNot Nothing Then LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template->setNextClipEasingCurve Returned FALSE " & sMediaPath, False)
            End If

        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    If LOG IsNot Nothing Then LOG.AddMSG("uc_playcntrl[" & _3DIndex.ToString() & "]->Process_Template " & ex.Message.ToString(), False)
                End If
            End If
            Return False ' Dont update the label text
        End Try
        Return True
    End Function


#End Region

#End Region 'MVPLAY ROUTINES

#Region "PHONE ROUTINES"
#End Region ' END of CG ROUTINES

#Region "ClipServer / SERVICE ROUTINES/FUNCTIONS"
#End Region ' END of ClipServer ROUTINES

#Region "ClipServer Interfaces / routines"

    ' PASS A MEDIA FILE TO DISPLAY on S MONITOR (SQUARE)
    Public Function PassMedia4_3D(ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, ByVal bLoop As Boolean, ByVal bCalledByPlayList As Boolean, ByVal bPlayOnBGLayer As Boolean, ByVal Log2POP_DB As Boolean, ByVal CallingBTN_ThumbnailPath As String, ByVal bAutoStart As Boolean, ByVal PreLoadClip As Boolean, ByVal AutoClose As Boolean, ByVal bRenderAudio As Boolean, Optional ByVal StopClipMethod As StopClipMethod = StopClipMethod.FadeToTransparent, Optional ResizeMethod As Integer = 0, Optional ByVal TimeOnTargetTicks As Long = 0) As Boolean
        ' Entry point for one media file. It returns True only when the extension is known and the
        ' matching Process routine succeeds. A direct request, not from a playlist, is refused
        ' while the control is Locked; playlist calls go through regardless.
        If bCalledByPlayList = False And Me.Locked Then Return False ' what about mode 1 ???

        If glob_ProgramSettings.Debug = True Then
            If LOG IsNot Nothing Then
                LOG.AddMSG("PassMedia4_3D-> Passed File " & sMediaPath & " Loop " & bLoop & " CalledbyPL " & bCalledByPlayList & " onBGLayer " & bPlayOnBGLayer & Log2POP_DB & " AutoStart " & bAutoStart & " PreLoad " & PreLoadClip & " AutoClose " & AutoClose, False)
            End If
        End If

        ' A missing file is logged and fails before any option object is built or any playlist is
        ' cancelled.
        If glob_FileExists(sMediaPath) = False Then
            If LOG IsNot Nothing Then LOG.AddMSG("Invalid Path : " & sMediaPath, True)
            Return False
        Else
            Dim sExt As String = String.Empty

            Try
                ' GetExtension keeps the dot, so "clip.mp4" gives ".MP4", matching the Case lists
                ' below. A path with no extension gives an empty string and is rejected next.
                sExt = Path.GetExtension(sMediaPath).ToUpper()
            Catch ex As Exception
                sExt = String.Empty
            End Try


            If String.IsNullOrWhiteSpace(sExt) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl:PassMedia4_3D - Could not find file extention from " & sMediaPath, True)
                Return False
            End If

            Dim bOK As Boolean = False

            Try
                Dim myClipOpt As New glob_mvPlay2_ClipOption

                ' The layer is set first because SetupClipOption_PlaylistStop and every Process
                ' routine read myClipOpt.Layer to address the player.
                SetupClipOption_Layer(myClipOpt, sExt, bPlayOnBGLayer)

                myClipOpt.AudioEnabled = bRenderAudio

                ' NumberOfLoops is 1 for a single play and 0 when looping is requested.
                If bLoop = False Then
                    myClipOpt.NumberOfLoops = 1
                Else
                    myClipOpt.NumberOfLoops = 0
                End If

                SetupClipOption_PlaylistOrPreload(myClipOpt, bCalledByPlayList, PreLoadClip, bAutoStart, AutoClose)
                SetupClipOption_ResizeOption(myClipOpt, sExt, ResizeMethod)
                ' Runs only after the layer is set. A direct play on layer 2, 7 or 4 cancels that
                ' layer's playlist before the new clip is configured, so the playlist cannot queue
                ' another item over it.
                SetupClipOption_PlaylistStop(myClipOpt, bCalledByPlayList)

                ' The stop method is stored per level, chosen by bPlayOnBGLayer rather than by the
                ' layer number. It is stored before the extension is checked, so an unrecognised
                ' file still updates it.
                If bPlayOnBGLayer Then
                    _BGStop2Level = StopClipMethod
                Else
                    _FGStop2Level = StopClipMethod
                End If

                Select Case sExt
                    Case ".MP4", ".WMV", ".MKV", ".AVI", ".MPG", ".MOV"
                        bOK = Process_Video(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration, TimeOnTargetTicks)

                    Case ".BMP", ".PNG", ".JPG", ".JPEG"
                        bOK = Process_Image(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration, TimeOnTargetTicks)

                    Case ".TMP" ' Template (web-browser) engine
                        bOK = Process_Template(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)
                        ' PassTemplateXML runs only when Process_Template returned True, so the
                        ' template data is never sent to a layer whose setup failed or was
                        ' aborted.
                        If bOK Then
                            'SMPTE WORK
                            PassTemplateXML(sMediaPath, bPlayOnBGLayer, bCalledByPlayList)
                        End If

                    ' An unrecognised extension leaves bOK False and logs nothing, so the caller
                    ' simply receives False and CurrentMediaType is cleared to None.
                    Case Else
                        ' Dimiss messages / information without displaying any errors.
                        CurrentMediaType = MediaType.None

                End Select

                sExt = Nothing

                myClipOpt = Nothing

            Catch ex As Exception
                ' Any exception raised during setup or dispatch is logged and returns False, the
                ' same result as an unrecognised extension or a failed Process routine.
                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing AndAlso LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->PassMedia4_3D : " & ex.Message.ToString, False)

                Return False ' Dont update the label text
            End Try

            Return bOK
        End If

    End Function
#End Region  'End of CLipServer Interfaces

End Class
