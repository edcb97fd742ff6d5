' Builds the player calls that load media onto layers of the 3D output at index _3DIndex and
' manages the playlists tied to those layers. PassMedia4_3D is the entry point for single files:
' it fills a glob_mvPlay2_ClipOption, picks the layer, and hands off to Process_Video,
' Process_Image or Process_Template by upper-cased extension. PreLoadClip queues a button's clip
' with AutoStart off, and PlayNextClip then asks frmUI.mvp to play the next clip on that button's
' layer 2 or 7. PassPlayList routes .PLV playlists to layers 2/7 and .PLB playlists to layers 4/6.
' Every player call is preceded by a check of frmUI.aborting, so shutdown can stop a sequence
' partway.
Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Transition settings for .PLV playlists sent to the background layer 2; PassPlayList sets
    ''' these three together, and the FGV fields play the same role for layer 7.
    ''' </summary>
    Private BGVTransitionName As String
    Private BGVTransitionCurve As String
    Private BGVTransitionDuration As Double

#Region "Video Regions "
    ''' <summary>
    ''' Configures and opens a video on myCO.Layer. It sets resize first, then clip options,
    ''' transition and easing curve, and then calls openClip. The settings calls and openClip each
    ''' sit in their own Try, so a failure while applying settings is logged and the open is still
    ''' attempted.
    ''' </summary>
    Private Sub Process_Video(ByRef myCO As glob_mvPlay2_ClipOption, sMediaPath As String, TransitionName As String, TransitionCurve As String, TransitionDuration As Double)


        CurrentMediaType = MediaType.Video

        Dim bResizeSuccess As Boolean
        Dim bOpenClipSuccess As Boolean
        Dim bError As Boolean

        ' Reading every option from myCO inside its own Try means a failed access is logged here
        ' rather than aborting the later player calls.
        Try
            Dim LayerIndex As Short
            Dim AudioEnabled As Boolean

            Dim NumberOfLoops As Integer

            Dim AutoStart As Boolean

            Dim AutoClose As Boolean

            Dim AutoRewind As Boolean
            LayerIndex = myCO.Layer
            AudioEnabled = myCO.AudioEnabled
            NumberOfLoops = myCO.NumberOfLoops
            AutoStart = myCO.AutoStart
            AutoClose = myCO.AutoClose
            AutoRewind = myCO.AutoRewind

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("unPlayCntrl->PassMedia4_3D VIDEO Error rasied when referencing myCO class object : " & ex.Message, True)
            Else
                LOG.AddMSG("unPlayCntrl->PassMedia4_3D VIDEO Error rasied when referencing myCO class object", True)
            End If

        End Try
        Try
            If frmUI.aborting Then Exit Sub
            ' The trailing 0 is the same value Process_Image and Process_Template pass;
            ' PreLoadClip passes 1 instead.
            bResizeSuccess = frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, myCO.ResizeOption, 0)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0, 0, 0)


        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("uc_playcntrl->PassMedia4_3D Setting Options for Videos " & ex.Message.ToString, False)
            Else
                LOG.AddMSG("uc_playcntrl->PassMedia4_3D Setting Options for Videos Exception NULL", False)

            End If
        End Try

        ' Both flags start in the failure-neutral state; only a thrown exception sets bError, and
        ' only a True result from openClip clears the stop below.
        bError = False

        bOpenClipSuccess = False
        Try
            If frmUI.aborting Then Exit Sub
            bOpenClipSuccess = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            If bOpenClipSuccess = False Then
                LOG.AddMSG("un_PlayCntrl->PassMedia4_3D OpenClip returned FALSE ER1", True)

            End If

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                If String.IsNullOrEmpty(ex.Message) = False Then LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->VIDEO ERROR " & ex.Message.ToString, False)

            Else
                LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->VIDEO ERROR Exception NULL", False)
            End If

            bError = True

        End Try

        ' When openClip throws or returns False, the failed layer is stopped so it does not keep
        ' showing the previous clip. Layer 2 uses StopBGV and layer 7 uses StopFGV; a failure on
        ' any other layer leaves playback untouched.
        If (bError = True) Or (bOpenClipSuccess = False) Then
            If myCO.Layer = 2 Then
                StopBGV(False)
            ElseIf myCO.Layer = 7 Then
                StopFGV(False)
            End If
        End If

    End Sub
#End Region
#Region "__Image_Regions"
    ''' <summary>
    ''' Configures and opens a still image. The order differs from Process_Video: options,
    ''' transition and easing come first, and resize is set last. A False return from openClip is
    ''' only logged. An exception from openClip stops layer 2 or 7.
    ''' </summary>
    Private Sub Process_Image(ByRef myCO As glob_mvPlay2_ClipOption, sMediaPath As String, TransitionName As String, TransitionCurve As String, TransitionDuration As Double)

        CurrentMediaType = MediaType.Picture

        Dim IncommingLayerIndex As Short
        Dim IncommingAudioEnabled As Boolean
        Dim IncommingNumberOfLoops As Integer
        Dim IncommingAutoStart As Boolean
        Dim IncommingAutoClose As Boolean
        Dim IncommingAutoRewind As Boolean

        Try
            IncommingLayerIndex = myCO.Layer
            IncommingAudioEnabled = myCO.AudioEnabled
            IncommingNumberOfLoops = myCO.NumberOfLoops
            IncommingAutoStart = myCO.AutoStart
            IncommingAutoClose = myCO.AutoClose
            IncommingAutoRewind = myCO.AutoRewind

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("unPlayCntrl->PassMedia4_3D IMAGE Error rasied when referencing myClipOpt class object : " & ex.Message, True)
            Else
                LOG.AddMSG("unPlayCntrl->PassMedia4_3D IMAGE Error rasied when referencing myClipOpt class object", True)
            End If


        End Try

        ' This flag holds the resize result and is later reused for the openClip result.
        Dim bResizeSuccess As Boolean

        Try
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0, 0, 0)

            If frmUI.aborting Then Exit Sub
            bResizeSuccess = frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, myCO.ResizeOption, 0)


        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("uc_playcntrl->PassMedia4_3D Setting IMG Options " & ex.Message.ToString, False)
            Else
                LOG.AddMSG("uc_playcntrl->PassMedia4_3D Setting IMG Options Exception NULL", False)

            End If
        End Try

        Dim bLoadSuccess As Boolean

        bLoadSuccess = False
        Try
            ' Logs my3DIndex, while the player calls below pass _3DIndex.
            If glob_Debug Then LOG.AddMSG("[DEBUG] Index: " & my3DIndex.ToString & " frmui.mvp.openClip " & sMediaPath, False)

            If frmUI.aborting Then Exit Sub
            bResizeSuccess = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)

            If bResizeSuccess = False Then
                LOG.AddMSG("ucPlayCtrl->PassMedia4_3D Error Loading Image", True)

            End If

        Catch ex As Exception

            If ex.Message IsNot Nothing Then

                If String.IsNullOrEmpty(ex.Message) = False Then
                    If sMediaPath IsNot Nothing Then
                        LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->IMAGE ERROR " & ex.Message.ToString & " File: " & sMediaPath, False)

                    Else
                        LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->IMAGE ERROR " & ex.Message.ToString & " File: sMediaPath is NOTHING", False)

                    End If

                Else
                    LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->IMAGE ERROR Exception NULL", False)
                End If

            End If

            ' This flag is set only when openClip threw. It is not set when openClip returned
            ' False, so only an exception reaches the stop branch below.
            bLoadSuccess = True


        End Try
        ' On an exception, layer 2 is stopped through StopBGV and layer 7 through StopFGV. Other
        ' layers are left as they were.
        If bLoadSuccess = True Then
            If myCO.Layer = 2 Then

                StopBGV(False)

                Exit Sub
            End If
            If myCO.Layer = 7 Then

                StopFGV(False)

                Exit Sub

            End If
        End If
    End Sub
#End Region
#Region "_Template_Region"
    ''' <summary>
    ''' Prepares a template layer with no resize, regardless of myCO.ResizeOption, plus the given
    ''' transition and easing curve. It does not open anything itself; PassMedia4_3D calls
    ''' PassTemplateXML right after this.
    ''' </summary>
    Private Sub Process_Template(ByRef myCO As glob_mvPlay2_ClipOption, sMediaPath As String, TransitionName As String, TransitionCurve As String, TransitionDuration As Double)

        CurrentMediaType = MediaType.Picture

        Try

            If frmUI.aborting Then Exit Sub
            Dim Resz As Boolean = frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, _ResizeOptions._NoResize, 0)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)
            ' Records the trimmed transition name per layer: 4 goes to sLastUsedBGBugTransition
            ' and 6 to sLastUsedFGBugTransition. If TransitionName is Nothing, Trim throws, the
            ' error is logged, and the easing curve call is skipped.
            If myCO.Layer = 4 Then
                sLastUsedBGBugTransition = TransitionName.Trim
            ElseIf myCO.Layer = 6 Then
                sLastUsedFGBugTransition = TransitionName.Trim

            End If
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0, 0, 0)

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("uc_playcntrl->PassMedia4_3D TMP " & ex.Message.ToString, False)
            End If

        End Try


    End Sub
#End Region
#Region "__Play_Media_ALL_Functions__"
    ''' <summary>
    ''' Entry point for playing one file. A Locked control blocks direct calls but not playlist
    ''' calls. The clip option is built by the SetupClipOption helpers before dispatch, and the
    ''' chosen stop method is stored for the background or foreground side.
    ''' </summary>
    Public Sub PassMedia4_3D(sMediaPath As String, TransitionName As String, TransitionCurve As String, TransitionDuration As Double, bLoop As Boolean, bCalledByPlayList As Boolean, bPlayOnBGLayer As Boolean, Log2POP_DB As Boolean, CallingBTN_ThumbnailPath As String, bAutoStart As Boolean, PreLoadClip As Boolean, AutoClose As Boolean, bRenderAudio As Boolean, Optional StopClipMethod As StopClipMethod = StopClipMethod.FadeToTransparent, Optional ResizeMethod As Integer = 0)


        If bCalledByPlayList = False Then
            If Me.Locked = True Then Exit Sub
        End If
        Dim FileExtentionCapsFull As String = ""

        ' Upper-casing makes the extension match below case-insensitive, so ".mp4" and ".MP4" both
        ' reach Process_Video. An empty extension ends the call before any option is built.
        FileExtentionCapsFull = GetFileExtention(sMediaPath).ToUpper

        If FileExtentionCapsFull = "" Then Exit Sub

        Dim myClipOpt As New glob_mvPlay2_ClipOption

        SetupClipOption_Layer(myClipOpt, FileExtentionCapsFull, bPlayOnBGLayer)

        myClipOpt.AudioEnabled = bRenderAudio

        ' With looping off, the clip plays once: NumberOfLoops = 1.
        If bLoop = False Then
            myClipOpt.NumberOfLoops = 1

        Else
            myClipOpt.NumberOfLoops = 0 'Don't know why but 0 seems to be the loop forever cycle

        End If
        SetupClipOption_PlaylistOrPreload(myClipOpt, bCalledByPlayList, PreLoadClip, bAutoStart, AutoClose)

        SetupClipOption_ResizeOption(myClipOpt, FileExtentionCapsFull, ResizeMethod)

        SetupClipOption_PlaylistStop(myClipOpt, bCalledByPlayList)

        ' Only one of _BGStop2Level or _FGStop2Level changes per call, chosen by the same
        ' bPlayOnBGLayer flag that was passed to SetupClipOption_Layer.
        If bPlayOnBGLayer = True Then
            _BGStop2Level = StopClipMethod
        Else
            _FGStop2Level = StopClipMethod
        End If

        Dim iMediaType As Byte = 0

        ' An extension outside these lists only resets CurrentMediaType to None; nothing is sent
        ' to the player and the stop method set above stays recorded.
        Select Case FileExtentionCapsFull

            Case Is = ".AVI", ".MPG", ".WMV", ".MOV", ".MP4", ".MKV"
                Process_Video(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)

            Case Is = ".BMP", ".PNG", ".JPG", ".JPEG"
                Process_Image(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)

            Case Is = ".TMP"
                Process_Template(myClipOpt, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)

                ' A .TMP file is passed to both Process_Template and PassTemplateXML, with the
                ' third argument False.
                PassTemplateXML(sMediaPath, bPlayOnBGLayer, False)

            Case Else
                CurrentMediaType = MediaType.None

        End Select

        FileExtentionCapsFull = Nothing
        myClipOpt = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Queues a button's media on the player without starting it. Missing files produce a dialog
    ''' unless AvailableInCurrentMediaDir finds them. Unlike PassMedia4_3D, there is no playlist
    ''' bypass of Locked here.
    ''' </summary>
    Public Sub PreLoadClip(btn As clsMediaButton)

        If btn.SRC_Path.Trim = "" Then Exit Sub

        If Locked Then Exit Sub
        Dim bResizeSuccess As Boolean


        If Not IO.File.Exists(btn.SRC_Path) Then
            If Not AvailableInCurrentMediaDir(btn.SRC_Path) Then
                Dim m As New diaMsgBox("The media referenced by this button is MISSING!", "Missing Media", True, True, False, True, False)
                m.ShowDialog(frmUI)
                m.Dispose()
                m = Nothing
                Exit Sub

            End If
        End If

        Dim fi As New IO.FileInfo(btn.SRC_Path)

        If fi Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(fi.Extension) Then Exit Sub


        Dim myClipOpt As New glob_mvPlay2_ClipOption

        ' Templates always go to layer 6, whatever ShowOnBackgroundLayer says. Other media go to 2
        ' for background and 7 for foreground, the two layers PlayNextClip uses.
        If fi.Extension.ToUpper = ".TMP" Then
            myClipOpt.Layer = 6

        Else
            If btn.ShowOnBackgroundLayer = True Then
                myClipOpt.Layer = 2
            Else
                myClipOpt.Layer = 7
            End If
        End If

        myClipOpt.AudioEnabled = btn.RenderAudio

        ' The loop count follows the PassMedia4_3D convention: 1 for a single play, 0 when the
        ' button loops.
        If btn.LoopMedia = False Then
            myClipOpt.NumberOfLoops = 1
        Else
            myClipOpt.NumberOfLoops = 0
        End If

        myClipOpt.AutoClose = btn.AutoCloseAtEnd

        ' I don't think these factor in to pre-loading "AutoStart",
        ' "AutoRewind" this is set when calling setNextClip VideoOptions
        myClipOpt.AutoStart = False
        myClipOpt.AutoRewind = False

        ' For non-template media, the button's own resize method applies only when the display at
        ' _3DIndex allows background resize; otherwise _TileBestFit is forced.
        If fi.Extension.ToUpper = ".TMP" Then
            myClipOpt.ResizeOption = _ResizeOptions._NoResize

        Else
            If Displays(_3DIndex).bAllowBGResize = True Then
                myClipOpt.ResizeOption = btn.ResizeMethod
            Else
                myClipOpt.ResizeOption = _ResizeOptions._TileBestFit
            End If
        End If

        Dim iMediaType As Byte = 0


        ' Only video and image extensions reach the player. A .TMP file gets its layer and resize
        ' set above but falls to Case Else here, so nothing is loaded for it.
        Select Case fi.Extension.ToUpper

            Case ".AVI", ".MPG", ".WMV", ".MOV", ".MP4", ".BMP", ".PNG", ".JPG", ".JPEG", ".MKV"

                If (fi.Extension.ToUpper = ".BMP") Or (fi.Extension.ToUpper = ".PNG") Or (fi.Extension.ToUpper = ".JPG") Or (fi.Extension.ToUpper = ".JPEG") Then
                    CurrentMediaType = MediaType.Picture
                Else
                    CurrentMediaType = MediaType.Video
                End If

                ' Preloading onto layer 2 or 7 flags any playlist running there to cancel, so a
                ' manual clip takes over the layer.
                If myClipOpt.Layer = 2 Then
                    If BGVPlaylist.RunningPlaylistMode Then BGVPlaylist.PlayList_Cancel = True
                ElseIf myClipOpt.Layer = 7 Then
                    If FGVPlaylist.RunningPlaylistMode Then FGVPlaylist.PlayList_Cancel = True
                End If

                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipOptions(_3DIndex, myClipOpt.Layer, myClipOpt.AudioEnabled, myClipOpt.NumberOfLoops, myClipOpt.AutoStart, myClipOpt.AutoClose, myClipOpt.AutoRewind)

                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipTransition(_3DIndex, myClipOpt.Layer, btn.TransitionName, btn.TransitionDuration)

                If frmUI.aborting Then Exit Sub
                frmUI.mvp.setNextClipEasingCurve(_3DIndex, myClipOpt.Layer, btn.TransitionCurve, 0, 0, 0)

                If frmUI.aborting Then Exit Sub
                bResizeSuccess = frmUI.mvp.setNextClipResizeOption(_3DIndex, myClipOpt.Layer, myClipOpt.ResizeOption, 1)  ' Setting 1 to 0, 3 was giving me a jerky loop transition.


                Dim err As Boolean = False

                Try
                    If frmUI.aborting Then Exit Sub
                    ' This reuses bResizeSuccess for the openClip result, which is not checked
                    ' afterwards; only an exception ends the call early.
                    bResizeSuccess = frmUI.mvp.openClip(_3DIndex, myClipOpt.Layer, btn.SRC_Path)


                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        If String.IsNullOrEmpty(ex.Message) = False Then
                            LOG.AddMSG("ucPlayCntrl->PassMedia4_3D->VIDEO ERROR " & ex.Message.ToString, False)

                            ' On an open error with a non-empty message, both layers are stopped
                            ' and the user sees a dialog naming the path. With an empty message,
                            ' only err is set and the call just exits.
                            StopBGV(True)
                            StopFGV(True)
                            Dim dmb As New diaMsgBox("Error Opening video:" & vbCrLf & btn.SRC_Path &
                                                     vbCrLf & "Playback has been stopped.", "Open Video Error", True, True, False, True, False)

                            dmb.ShowDialog(frmUI)

                            If dmb IsNot Nothing Then dmb.Dispose()

                        End If


                    End If
                    err = True
                End Try
                If err = True Then Exit Sub

            Case Else
                CurrentMediaType = MediaType.None

        End Select

        fi = Nothing
        myClipOpt = Nothing

    End Sub

    ''' <summary>
    ''' Plays the clip previously queued on the button's layer. It returns True only when
    ''' frmUI.mvp.playNextClip succeeds; Locked, aborting or a False result return the default
    ''' False.
    ''' </summary>
    Public Function PlayNextClip(btn As clsMediaButton, Optional bCalledByPlaylist As Boolean = False) As Boolean
        If Locked Then Return False

        Dim bResult As Boolean
        Dim Layer As Short

        ' Layer is always 2 or 7 here, so only the BGV and FGV playlist branches below are taken.
        If btn.ShowOnBackgroundLayer = True Then
            Layer = 2
        Else
            Layer = 7
        End If

        ' A manual call cancels that layer's playlist, switches off playlist mode and drops its
        ' items. A playlist call instead marks the playlist running and uncancelled before the
        ' clip starts.
        If (bCalledByPlaylist = False) Then
            If Layer = 2 Then
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing

            ElseIf Layer = 7 Then
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlaylistItems = Nothing

            ElseIf Layer = 6 Then
                BG_BugPlaylist.PlayList_Cancel = True
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing

            End If

        Else
            If Layer = 2 Then
                BGVPlaylist.PlayList_Cancel = False
                BGVPlaylist.RunningPlaylistMode = True

            ElseIf Layer = 7 Then
                FGVPlaylist.PlayList_Cancel = False
                FGVPlaylist.RunningPlaylistMode = True

            ElseIf Layer = 6 Then
                BG_BugPlaylist.PlayList_Cancel = False
                BG_BugPlaylist.RunningPlaylistMode = True

            End If

        End If
        If frmUI.aborting Then Exit Function
        bResult = frmUI.mvp.playNextClip(_3DIndex, Layer)

        If bResult = False Then

            Exit Function
        End If

        Return True


    End Function

    ''' <summary>
    ''' Starts a playlist file on a layer chosen by extension and ShowOnBackgroundLayer. A .PLV file
    ''' goes to 2 or 7 and keeps the audio and resize arguments. A .PLB file goes to 4 or 6 with
    ''' audio off and _Stretch resize. Any other extension returns without changes.
    ''' </summary>
    Public Sub PassPlayList(PlayFilePath As String, argLoopPlaylist As Boolean, ShowOnBackgroundLayer As Boolean, TransitionName As String, TransitionCurve As String, TransitionDuration As Double, RenderAudio As Boolean, Optional ResizeMethod As Integer = 0)
        If PlayFilePath = "" Then Exit Sub

        ' When the path is not found directly, AvailableInCurrentMediaDir is consulted and a False
        ' result ends the call. The File.Exists check below must still pass before the extension
        ' is read.
        If Not System.IO.File.Exists(PlayFilePath) Then
            If Not AvailableInCurrentMediaDir(PlayFilePath) Then Exit Sub

        End If

        If Not System.IO.File.Exists(PlayFilePath) Then Exit Sub


        Dim PlayFilePathExtCaps As String = ""
        Dim fiPlayFile As New System.IO.FileInfo(PlayFilePath)
        Select Case fiPlayFile.Extension.ToUpper

            Case ".PLV"
                ' The transition settings are stored in the BGV or FGV fields before
                ' PlaylistHandler_AllLayers is called, so they are already in place for that layer
                ' when the handler runs.
                If ShowOnBackgroundLayer = True Then
                    BGVTransitionName = TransitionName
                    BGVTransitionCurve = TransitionCurve
                    BGVTransitionDuration = TransitionDuration

                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 2, RenderAudio, ResizeMethod)


                Else
                    FGVTransitionName = TransitionName
                    FGVTransitionCurve = TransitionCurve
                    FGVTransitionDuration = TransitionDuration


                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 7, RenderAudio, ResizeMethod)


                End If

            Case ".PLB"
                ' .PLB playlists store their transitions in the BG_Bug or FG_Bug fields. Layer 4
                ' takes the background route and layer 6 the foreground, matching the layers whose
                ' names Process_Template records.
                If ShowOnBackgroundLayer = True Then
                    BG_BugTransitionName = TransitionName
                    BG_BugTransitionCurve = TransitionCurve
                    BG_BugTransitionDuration = TransitionDuration

                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 4, False, _ResizeOptions._Stretch)
                Else
                    FG_BugTransitionName = TransitionName
                    FG_BugTransitionCurve = TransitionCurve
                    FG_BugTransitionDuration = TransitionDuration

                    PlaylistHandler_AllLayers(PlayFilePath, argLoopPlaylist, 6, False, _ResizeOptions._Stretch)
                End If


            Case Else
                Exit Sub

        End Select


        fiPlayFile = Nothing
        PlayFilePathExtCaps = Nothing

    End Sub

End Class
