' Sends one media file to the 3D playback engine in frmUI.mvp. PassMedia4_3D checks the lock and
' the path, takes the file's uppercase extension and builds a glob_mvPlay2_ClipOption. The
' SetupClipOption_* helpers fill in its layer, start and close behaviour and resize mode, and
' cancel any running playlist on that layer. The call is then dispatched by extension to
' Process_Video, Process_Image or Process_Template, which push settings to mvp and then open the
' clip. The helpers share state through myCO, and the order matters: Layer must be set before the
' playlist-stop step reads it.
Imports System.IO

Partial Public Class uc_PlayCntrl
    Inherits UserControl

    ''' <summary>
    ''' Returns the extension with its leading dot, for example "D:\media\intro.mov" gives ".mov".
    ''' It returns an empty string for an empty path, for a path that is neither on disk nor found
    ''' by AvailableInCurrentMediaDir, or for a path FileInfo rejects. PassMedia4_3D treats that
    ''' empty result as a reason to stop.
    ''' </summary>
    Private Function GetFileExtention(ByVal sMediaPath As String) As String
        GetFileExtention = ""
        If sMediaPath = "" Then Exit Function

        If (File.Exists(sMediaPath) = False) Then
            If (AvailableInCurrentMediaDir(sMediaPath) = False) Then
                ' A missing file shows a modal box owned by frmUI before returning empty, so the
                ' user sees the problem as well as the log.
                Dim FNF As New diaMsgBox("The media referenced by this button is MISSING!", "Missing Media", True, True, False, True, , 1, diaMsgBox.FontSize.Font_16)
                FNF.ShowDialog(frmUI)
                If Not (FNF Is Nothing) Then FNF.Dispose()
                Exit Function
            End If
        End If

        Dim myFI As FileInfo = Nothing

        Try
            ' The FileInfo constructor throws on malformed paths. Catching that here turns the
            ' error into the same empty-result path as a missing file.
            myFI = New FileInfo(sMediaPath)
        Catch ex As Exception
            myFI = Nothing
        End Try

        If myFI Is Nothing Then Exit Function
        If String.IsNullOrEmpty(myFI.Extension) Then Exit Function
        GetFileExtention = ""
        GetFileExtention = myFI.Extension
    End Function

    ''' <summary>
    ''' Templates (".TMP") go to layer 4 on the background side or 6 on the foreground side; every
    ''' other extension goes to 2 or 7. The comparison is case-sensitive, so the caller must pass
    ''' the extension already uppercased.
    ''' </summary>
    Private Sub SetupClipOption_Layer(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String, ByVal bPlayOnBGLayer As Boolean)
        If FI = ".TMP" Then
            If bPlayOnBGLayer Then
                myCO.Layer = 4
            Else
                myCO.Layer = 6
            End If

            Exit Sub
        End If

        If bPlayOnBGLayer Then
            myCO.Layer = 2
        Else
            myCO.Layer = 7
        End If

    End Sub

    ''' <summary>
    ''' Playlist calls ignore the caller's bAutoStart and AutoClose. They start at once unless
    ''' preloading, and never auto-close or rewind. Direct calls use the caller's flags, with
    ''' AutoRewind following AutoClose, so for direct calls PreLoadClip gives the same result either
    ''' way.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistOrPreload(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean, ByVal PreLoadClip As Boolean, ByVal bAutoStart As Boolean, ByVal AutoClose As Boolean)

        If bCalledByPlayList And Not PreLoadClip Then
            myCO.AutoStart = True
            myCO.AutoClose = False
            myCO.AutoRewind = False
            Exit Sub
        End If

        If bCalledByPlayList And PreLoadClip Then
            myCO.AutoStart = False
            myCO.AutoClose = False
            myCO.AutoRewind = False
            Exit Sub
        End If

        If Not bCalledByPlayList And PreLoadClip Then
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
            Exit Sub
        End If

        'if not PreLoadclip then do the below
        myCO.AutoStart = bAutoStart
        myCO.AutoClose = AutoClose
        myCO.AutoRewind = AutoClose

    End Sub

    ''' <summary>
    ''' Templates are never resized. On a display that allows background resize, ResizeMethod 0, 6
    ''' and 7 map to stretch, zoom-and-crop and auto-zoom, and any other value leaves ResizeOption
    ''' as the new object had it. Otherwise the clip is tiled best fit whatever ResizeMethod says.
    ''' </summary>
    Private Sub SetupClipOption_ResizeOption(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String, Optional ByVal ResizeMethod As Integer = 0)

        If FI = ".TMP" Then
            myCO.ResizeOption = _ResizeOptions._NoResize
            Exit Sub
        End If

        If Displays(_3DIndex).bAllowBGResize Then
            Select Case ResizeMethod
                Case 0
                    myCO.ResizeOption = _ResizeOptions._Stretch
                Case 6
                    myCO.ResizeOption = _ResizeOptions._ZoomAndCrop
                Case 7
                    myCO.ResizeOption = _ResizeOptions._AutoZoom
                Case Else
            End Select
        Else
            myCO.ResizeOption = _ResizeOptions._TileBestFit
        End If


    End Sub

    ''' <summary>
    ''' Only direct calls cancel a playlist; a playlist loading its own next item keeps running.
    ''' Layer 2 maps to the BG video playlist, 7 to the FG video playlist, and 4 to BG_BugPlaylist.
    ''' Layer 6 cancels nothing.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistStop(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean)
        If bCalledByPlayList Then Exit Sub

        ' Depends on SetupClipOption_Layer having run first; on an unset Layer none of these
        ' branches match and no playlist is cancelled.
        If myCO.Layer = 2 Then
            BGVPlaylist.PlayList_Cancel = True
            BGVPlaylist.RunningPlaylistMode = False
            ' Clearing the items along with the cancel flag leaves the playlist object with
            ' nothing left to advance to.
            BGVPlaylist.PlaylistItems = Nothing
            Exit Sub
        End If

        If myCO.Layer = 7 Then
            FGVPlaylist.PlayList_Cancel = True
            FGVPlaylist.RunningPlaylistMode = False
            FGVPlaylist.PlaylistItems = Nothing
            Exit Sub
        End If

        If myCO.Layer = 4 Then
            BG_BugPlaylist.PlayList_Cancel = True
            BG_BugPlaylist.RunningPlaylistMode = False
            BG_BugPlaylist.PlaylistItems = Nothing
            Exit Sub
        End If


    End Sub

    Private Sub Process_Video(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double)
        ' CurrentMediaType is set before any engine call, so it already reads Video even if the
        ' abort check below exits early.
        CurrentMediaType = MediaType.Video
        Dim ExceptionRaised As Boolean = False
        Dim bOpenClipSuccess As Boolean = False
        Try
            Dim Layer = myCO.Layer
            Dim AudioEnabled = myCO.AudioEnabled
            Dim NumberOfLoops = myCO.NumberOfLoops
            Dim AutoStart = myCO.AutoStart
            Dim AutoClose = myCO.AutoClose
            Dim AutoRewind = myCO.AutoRewind
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("unPlayCntrl->Process_Video VIDEO Error rasied when referencing myCO class object : " & ex.Message, True)
            Else
                LOG.AddMSG("unPlayCntrl->Process_Video VIDEO Error rasied when referencing myCO class object", True)
            End If
        End Try

        Try
            ' frmUI.aborting is checked before each engine call. Exiting here also skips openClip
            ' and the layer-stop cleanup at the end.
            If frmUI.aborting Then Exit Sub
            ' All next-clip settings are pushed for this index and layer ahead of openClip, and in
            ' this order resize comes first.
            frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, myCO.ResizeOption, 0)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0, 0, 0)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then LOG.AddMSG("uc_playcntrl->Process_Video Setting Options for Videos " & ex.Message.ToString, True)
            If ex.Message Is Nothing Then LOG.AddMSG("uc_playcntrl->Process_Video Setting Options for Videos Exception NULL", True)
        End Try

        ExceptionRaised = False
        bOpenClipSuccess = False
        Try
            If frmUI.aborting Then Exit Sub
            ' openClip can fail in two ways, by returning False or by throwing, and both are
            ' tracked separately.
            bOpenClipSuccess = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            If bOpenClipSuccess = False Then LOG.AddMSG("un_PlayCntrl->Process_Video OpenClip returned FALSE ER1", True)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                If Not String.IsNullOrEmpty(ex.Message) Then
                    If sMediaPath IsNot Nothing Then
                        LOG.AddMSG("ucPlayCntrl->Process_Video->VIDEO ERROR " & ex.Message.ToString & " File: " & sMediaPath, True)
                    Else
                        LOG.AddMSG("ucPlayCntrl->Process_Video->VIDEO ERROR " & ex.Message.ToString & " File: sMediaPath is NOTHING", True)
                    End If
                Else
                    LOG.AddMSG("ucPlayCntrl->Process_Video->VIDEO ERROR Exception NULL. File: " & sMediaPath, True)
                End If
            Else
                LOG.AddMSG("ucPlayCntrl->Process_Video->VIDEO ERROR Exception is NOTHING. File: " & sMediaPath, True)
            End If
            ExceptionRaised = True
        End Try

        ' For video, a False return or an exception stops the background or foreground video
        ' layer. Template layers 4 and 6 are not stopped here.
        If (ExceptionRaised = True) Or (bOpenClipSuccess = False) Then
            If myCO.Layer = 2 Then
                StopBGV(False)
            ElseIf myCO.Layer = 7 Then
                StopFGV(False)
            End If
        End If

        Exit Sub

    End Sub

    Private Sub Process_Image(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double)
        ' Image clips mirror Process_Video, but resize is pushed last instead of first.
        CurrentMediaType = MediaType.Picture
        Try
            Dim Layer = myCO.Layer
            Dim AudioEnabled = myCO.AudioEnabled
            Dim NumberOfLoops = myCO.NumberOfLoops
            Dim AutoStart = myCO.AutoStart
            Dim AutoClose = myCO.AutoClose
            Dim AutoRewind = myCO.AutoRewind
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("unPlayCntrl->PassMedia4_3D IMAGE Error rasied when referencing myClipOpt class object : " & ex.Message, True)
            Else
                LOG.AddMSG("unPlayCntrl->PassMedia4_3D IMAGE Error rasied when referencing myClipOpt class object", True)
            End If
        End Try

        Try

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipOptions(_3DIndex, myCO.Layer, myCO.AudioEnabled, myCO.NumberOfLoops, myCO.AutoStart, myCO.AutoClose, myCO.AutoRewind)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0, 0, 0)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, myCO.ResizeOption, 0)

        Catch ex As Exception
            If ex.Message IsNot Nothing Then LOG.AddMSG("uc_playcntrl->PassMedia4_3D Setting IMG Options " & ex.Message.ToString, True)
            If ex.Message Is Nothing Then LOG.AddMSG("uc_playcntrl->PassMedia4_3D Setting IMG Options Exception NULL", True)
        End Try

        Dim bOpenClipSuccess As Boolean = False
        Dim ExceptionRaised As Boolean = False
        Try
            ' glob_Debug is checked here, while PassMedia4_3D checks glob_ProgramSettings.Debug.
            If glob_Debug Then LOG.AddMSG("[DEBUG] Index: " & my3DIndex.ToString & " frmui.mvp.openClip " & sMediaPath, False)
            If frmUI.aborting Then Exit Sub
            bOpenClipSuccess = frmUI.mvp.openClip(_3DIndex, myCO.Layer, sMediaPath)
            If (bOpenClipSuccess = False) Then LOG.AddMSG("ucPlayCtrl->PProcess_Image Error Loading Image", True)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                If Not String.IsNullOrEmpty(ex.Message) Then
                    If sMediaPath IsNot Nothing Then
                        LOG.AddMSG("ucPlayCntrl->Process_Image->IMAGE ERROR " & ex.Message.ToString & " File: " & sMediaPath, True)
                    Else
                        LOG.AddMSG("ucPlayCntrl->Process_Image->IMAGE ERROR " & ex.Message.ToString & " File: sMediaPath is NOTHING", True)
                    End If
                Else
                    LOG.AddMSG("ucPlayCntrl->Process_Image->IMAGE ERROR Exception NULL. File: " & sMediaPath, True)
                End If
            Else
                LOG.AddMSG("ucPlayCntrl->Process_Image->IMAGE ERROR Exception is NOTHING. File: " & sMediaPath, True)
            End If

            ExceptionRaised = True
        End Try

        ' Unlike video, a False return from openClip is only logged; only an exception stops layer
        ' 2 or 7.
        If ExceptionRaised Then
            If myCO.Layer = 2 Then
                StopBGV(False)
            ElseIf myCO.Layer = 7 Then
                StopFGV(False)
            End If
        End If

        Exit Sub

    End Sub

    ''' <summary>
    ''' No clip is opened here. The template content is handed over afterwards by PassTemplateXML in
    ''' PassMedia4_3D, and this method only prepares the layer's transition.
    ''' </summary>
    Private Sub Process_Template(ByRef myCO As glob_mvPlay2_ClipOption, ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double)

        CurrentMediaType = MediaType.Picture

        Try
            If frmUI.aborting Then Exit Sub
            ' Templates always use NoResize here, whatever ResizeOption holds in myCO.
            frmUI.mvp.setNextClipResizeOption(_3DIndex, myCO.Layer, _ResizeOptions._NoResize, 0)

            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, myCO.Layer, TransitionName, TransitionDuration)
            If myCO.Layer = 4 Then
                ' The trimmed transition name is kept per bug layer in sLastUsedBGBugTransition or
                ' sLastUsedFGBugTransition. A Nothing TransitionName throws at Trim, so the catch
                ' skips the easing call.
                sLastUsedBGBugTransition = TransitionName.Trim
            ElseIf myCO.Layer = 6 Then
                sLastUsedFGBugTransition = TransitionName.Trim
            End If


            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, myCO.Layer, TransitionCurve, 0, 0, 0)
        Catch ex As Exception
            If ex.Message IsNot Nothing Then LOG.AddMSG("uc_playcntrl->PassMedia4_3D TMP " & ex.Message.ToString, False)
            If ex.Message Is Nothing Then LOG.AddMSG("uc_playcntrl->PassMedia4_3D TMP ex.Message Is Nothing", False)
        End Try

    End Sub

    ''' <summary>
    ''' Entry point for a button or playlist to play a file. For example, a direct call with
    ''' "intro.mov", bPlayOnBGLayer True, bLoop False, PreLoadClip False, bAutoStart True and
    ''' AutoClose True gives layer 2, one loop, auto-start, auto-close and rewind on, and a
    ''' cancelled background video playlist, then goes to Process_Video.
    ''' </summary>
    Public Sub PassMedia4_3D(ByVal sMediaPath As String, ByVal TransitionName As String, ByVal TransitionCurve As String, ByVal TransitionDuration As Double, ByVal bLoop As Boolean, ByVal bCalledByPlayList As Boolean, ByVal bPlayOnBGLayer As Boolean, ByVal Log2POP_DB As Boolean, ByVal CallingBTN_ThumbnailPath As String, ByVal bAutoStart As Boolean, ByVal PreLoadClip As Boolean, ByVal AutoClose As Boolean, ByVal bRenderAudio As Boolean, Optional ByVal StopClipMethod As StopClipMethod = StopClipMethod.FadeToTransparent, Optional ByVal ResizeMethod As Integer = 0)

        ' The lock blocks only direct calls; a running playlist can still load its next item.
        If (bCalledByPlayList = False) And (Locked = True) Then Exit Sub
        Dim sExt As String


        If glob_ProgramSettings.Debug Then LOG.AddMSG("PassMedia4_3D-> Passed File " & sMediaPath & " Loop " & bLoop & " CalledbyPL " & bCalledByPlayList & " onBGLayer " & bPlayOnBGLayer & Log2POP_DB & " AutoStart " & bAutoStart & " PreLoad " & PreLoadClip & " AutoClose " & AutoClose, False)

        ' A missing path is only logged here; GetFileExtention decides whether to go on after
        ' checking the current media directory.
        If Not File.Exists(sMediaPath) Then
            LOG.AddMSG("Invalid Path : " & sMediaPath, True)
        End If

        sExt = String.Empty
        ' Uppercasing lets ".Mp4" match ".MP4" in the Select below and ".tmp" match the template
        ' checks in the helpers.
        sExt = GetFileExtention(sMediaPath).ToUpper
        If String.IsNullOrEmpty(sExt) Then
            LOG.AddMSG("Could not extract file extention from : " & sMediaPath, True)
            Exit Sub
        End If

        Dim myCO As New glob_mvPlay2_ClipOption
        SetupClipOption_Layer(myCO, sExt, bPlayOnBGLayer)

        myCO.AudioEnabled = bRenderAudio

        ' Looping clips pass 0 as NumberOfLoops and single plays pass 1.
        If Not bLoop Then
            myCO.NumberOfLoops = 1
        Else
            myCO.NumberOfLoops = 0
        End If

        SetupClipOption_PlaylistOrPreload(myCO, bCalledByPlayList, PreLoadClip, bAutoStart, AutoClose)

        SetupClipOption_ResizeOption(myCO, sExt, ResizeMethod)
        ' Must follow SetupClipOption_Layer, because it picks the playlist to cancel from
        ' myCO.Layer.
        SetupClipOption_PlaylistStop(myCO, bCalledByPlayList)

        ' The stop method is stored by background or foreground side, not by layer number, so a
        ' background template also sets _BGStop2Level.
        If bPlayOnBGLayer Then
            _BGStop2Level = StopClipMethod
        Else
            _FGStop2Level = StopClipMethod
        End If

        ' Unlisted extensions such as ".GIF" only set CurrentMediaType to None, yet the playlist
        ' cancel and the stop level above have already been applied.
        Select Case sExt
            Case ".AVI", ".MPG", ".WMV", ".MOV", ".MP4", ".MKV"
                Process_Video(myCO, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)


            Case ".JPG", ".BMP", ".PNG", ".JPEG"
                Process_Image(myCO, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)

            Case ".TMP"
                Process_Template(myCO, sMediaPath, TransitionName, TransitionCurve, TransitionDuration)

                ' Runs even when Process_Template exits early because frmUI.aborting is set.
                PassTemplateXML(sMediaPath, bPlayOnBGLayer, False)
            Case Else
                CurrentMediaType = MediaType.None
        End Select

        sExt = Nothing
        myCO = Nothing
    End Sub


End Class
