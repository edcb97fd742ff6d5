Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "hotkey handler"
    ''' <summary>
    ''' Dispatches function keys when the Ctrl setting allows it. F1 to F5 and F9 to F12 each apply
    ''' one action to every unlocked play control up to the sign count, and F6 stops audio. Escape
    ''' is checked afterwards, outside that gate.
    ''' </summary>
    Private Sub Process_Function_Keys(ByVal KeyVal As Integer, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The three branches reduce to one rule: proceed unless the setting requires Ctrl and Ctrl
        ' is not held. For example, with HotkeysRequireCNTRL True, F2 alone does nothing but
        ' Ctrl+F2 stops background video on each unlocked surface.
        Dim bProceedWithClick As Boolean = False
        If glob_ProgramSettings.HotkeysRequireCNTRL = True And e.Control = True Then
            bProceedWithClick = True
        ElseIf glob_ProgramSettings.HotkeysRequireCNTRL = True And e.Control = False Then
            bProceedWithClick = False
        ElseIf glob_ProgramSettings.HotkeysRequireCNTRL = False Then
            bProceedWithClick = True
        End If
        If bProceedWithClick = True Then
            Dim sTag As String = ""

            Select Case e.KeyValue
                Case Keys.F1 '--F1
                    Dim lsigncount As Integer = -1
                    ' The sign count from mvp sets the loop bound. A result of -1 skips the key
                    ' entirely, and 0 runs the loop zero times. The loop indexes ucPlayCntrl
                    ' directly, so the array must hold at least that many controls.
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            ' Locked controls are skipped, so a locked surface keeps its current
                            ' live state while the others toggle.
                            If Not ucPlayCntrl(i).Locked Then
                                ucPlayCntrl(i).ToggleLiveOnOff()
                            End If
                        Next
                    End If

                Case Keys.F2 '--F2
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ' F2 stops background video on each unlocked surface, passing
                                ' False through unchanged.
                                ucPlayCntrl(i).StopBGV(False)
                            End If
                        Next
                    End If

                Case Keys.F3 '--F3
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ' F3 hides the background bug on each unlocked surface.
                                ucPlayCntrl(i).Hide_BGBug(False)
                            End If
                        Next
                    End If

                Case Keys.F4 '--F4
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ' F4 hides the foreground bug on each unlocked surface, mirroring
                                ' F3.
                                ucPlayCntrl(i).Hide_FGBug(False)
                            End If
                        Next
                    End If

                Case Keys.F5
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ' F5 stops foreground video, the counterpart of F2's background
                                ' stop.
                                ucPlayCntrl(i).StopFGV(False)
                            End If
                        Next
                    End If

                Case Keys.F6
                    ' F6 acts on the single audio control rather than per surface, so it needs no
                    ' sign count.
                    Me.Uc_Audio1.StopAudio()

                Case Keys.F9 '--FUNCTUN F9
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ' F9 through F12 switch each unlocked surface to live input "1"
                                ' through "4" respectively, always with the "Cut" transition.
                                ucPlayCntrl(i).SwitchLiveInput("1", "Cut")
                            End If
                        Next
                    End If

                Case Keys.F10 '--FUNCTUN F10
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ucPlayCntrl(i).SwitchLiveInput("2", "Cut")
                            End If
                        Next
                    End If

                Case Keys.F11 '--FUNCTUN F11
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ucPlayCntrl(i).SwitchLiveInput("3", "Cut")
                            End If
                        Next
                    End If

                Case Keys.F12 '--FUNCTUN F12
                    Dim lsigncount As Integer = -1
                    lsigncount = mvp.getSignCount()
                    If lsigncount > -1 Then
                        For i As Integer = 0 To lsigncount - 1
                            If Not ucPlayCntrl(i).Locked Then
                                ucPlayCntrl(i).SwitchLiveInput("4", "Cut")
                            End If
                        Next
                    End If
            End Select
        End If

        ' Escape is tested separately from the Ctrl gate, so it calls StopAll even when the
        ' setting requires Ctrl and Ctrl is not held.
        If e.KeyValue = Keys.Escape Then
            Me.StopAll()
        End If
    End Sub
    'Passes the appropriate text command(txt strings) based on the hot key entered
    Private Sub SendHotKeyToButtons(ByVal sHKeyChar As String)
        ' Called from the remote hotkey command with a character that is already trimmed and
        ' uppercased. An empty string returns at once, as does a null page or a null button array.
        If Not sHKeyChar = "" Then
            If Not glob_ButtonPage Is Nothing Then
                If Not glob_ButtonPage.MediaButtons Is Nothing Then
                    If Not glob_ButtonPage.MediaButtons.Length <= 1 Then
                        For i = 0 To glob_ButtonPage.MediaButtons.Length - 1
                            If Not glob_ButtonPage.MediaButtons(i) Is Nothing Then
                                ' Matching trims and uppercases both sides, so a button keyed "a "
                                ' matches "A". Buttons with a blank or "NONE" key never match. The
                                ' loop does not stop at the first hit, so every button sharing the
                                ' key is passed to preview, in array order.
                                If glob_ButtonPage.MediaButtons(i).HotKeyChar.Trim.ToUpper = sHKeyChar.Trim.ToUpper And Not glob_ButtonPage.MediaButtons(i).HotKeyChar.Trim.ToUpper = "" And Not glob_ButtonPage.MediaButtons(i).HotKeyChar.Trim.ToUpper = "NONE" Then
                                    ' Preview receives the button's index in MediaButtons, not the
                                    ' button object.
                                    PassButtonClick2Preview(i)
                                End If
                            End If
                        Next

                    End If
                End If
            End If
        End If

    End Sub
#End Region

    Private Sub VisitObraViaWebsiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisitObraViaWebsiteToolStripMenuItem.Click
        ' Process.Start with a web address opens it in the system's default handler.
        System.Diagnostics.Process.Start("http://www.obravia.example")
    End Sub

#Region "Ext Cntrls"

#Region "external control"

    '******************************************************************************
    '                      EXTERNAL CONTROLLER CODE
    '******************************************************************************
#Region "external control pass media"
    ''' <summary>
    ''' Accepts any object whose text parses as an integer within the ucPlayCntrl bounds. For
    ''' example, with four controls "2" passes, while "4", "-1", "" or "abc" fail, as do a null
    ''' target and a null array. Every surface-addressed remote command below checks this before
    ''' indexing ucPlayCntrl.
    ''' </summary>
    Private Function IsValidSurfaceIndex(ByVal target As Object) As Boolean
        Dim idx As Integer
        If target Is Nothing OrElse Me.ucPlayCntrl Is Nothing Then Return False
        If Not Integer.TryParse(target.ToString(), idx) Then Return False
        Return idx >= 0 AndAlso idx < Me.ucPlayCntrl.Length
    End Function
    ''' <summary>
    ''' The delegate shares PassMedia_Sub's signature so the method can queue itself onto the UI
    ''' thread with the same argument.
    ''' </summary>
    Private Delegate Sub PassMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub PassMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If IsValidSurfaceIndex(cls.shTargetSurface) Then
            If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                ' Remote events may arrive off the UI thread. When mvp needs invoking, the same
                ' call is queued with BeginInvoke and this pass returns at once, and the queued
                ' pass does the work on the UI thread. BeginInvoke does not wait, so the remote
                ' handler returns before the media is handed over.
                If Me.mvp.InvokeRequired Then
                    Dim d As New PassMedia_Delegate(AddressOf PassMedia_Sub)
                    Me.BeginInvoke(d, New Object() {cls})
                Else
                    Dim tempClip As clsMediaButton
                    ' Without AutoStart the clip is only preloaded into the surface's next-clip
                    ' slot, ready for a later play-preloaded command. With AutoStart it goes
                    ' straight to PassMedia4_3D and plays.
                    If Not cls.AutoStart Then
                        tempClip = New clsMediaButton()
                        With tempClip
                            .AutoCloseAtEnd = cls.AutoClose
                            .AutoStart = cls.AutoStart
                            .RenderAudio = cls.AudioEnabled
                            .SRC_Path = cls.FilePath
                            .TransitionName = cls.TransitionName
                            .TransitionCurve = cls.TransitionCurve
                            .TransitionDuration = cls.TransitionDuration
                            .LoopMedia = cls.Looping
                            .ShowOnBackgroundLayer = cls.BGLayer
                            .ResizeMethod = cls.ResizeOption
                        End With
                        ' The preload is built from cls field by field, so the clip's loop,
                        ' transition, layer, audio and resize settings all come from the remote
                        ' command.
                        ucPlayCntrl(cls.shTargetSurface).PreLoadClip(tempClip)
                        Dim stime As Date = Now
                        Dim iLayer As Int16
                        ' The layer polled follows cls.BGLayer: 2 when it is set, otherwise 7.
                        If cls.BGLayer Then
                            iLayer = 2
                        Else
                            iLayer = 7
                        End If
                        Dim iPlayStatus As Int16 = -1
                        ' Blocks for up to five seconds, polling mvp until the next-clip status
                        ' reaches 2 or more. Application.DoEvents keeps pumping messages so the
                        ' form still repaints, and other queued commands can run during the wait.
                        ' If the status never reaches 2, the loop simply ends at the timeout
                        ' without raising an error.
                        While Not (iPlayStatus >= 2 Or Now > stime.AddSeconds(5))
                            iPlayStatus = mvp.getNextClipStatus(cls.shTargetSurface, iLayer)
                            Application.DoEvents()
                        End While
                    Else
                        ' Only the clip fields come from cls. The remaining positional arguments
                        ' are fixed, including an empty string and the FadeToTransparent stop
                        ' method.
                        ucPlayCntrl(cls.shTargetSurface).PassMedia4_3D(cls.FilePath, cls.TransitionName, cls.TransitionCurve, cls.TransitionDuration, cls.Looping, False, cls.BGLayer, True, "", cls.AutoStart, False, cls.AutoClose, cls.AudioEnabled, uc_PlayCntrl.StopClipMethod.FadeToTransparent, cls.ResizeOption)
                    End If
                End If
            End If
        End If

    End Sub
    Private Sub UcExternalCntrl_TCP1_Play_MasterPlayListSync(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.Play_MasterPlayListSync, UcExternalCntrl_TCP2.Play_MasterPlayListSync
        ' Sync requests go to the shared master playlist handler with 255 as the first argument,
        ' plus the target surface and the target variable from the command.
        Me.ucPlayCntrl_MasterPlaylistMessage(255, cls.shTargetSurface, cls.TargetVariable)
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayVideoCommand, UcExternalCntrl_TCP2.PlayVideoCommand
        ' Both video and bug play commands route here, so cls.BGLayer picks the layer, not the
        ' command type.
        Me.PassMedia_Sub(cls)
    End Sub
#End Region
#Region "External Control - Play Preloaded Media"
    Private Delegate Sub PlayPreloaded_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub PlayPreloadedMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        ' A target of 255 means every surface, and both the preloaded background and foreground
        ' clips are checked and started on each. Any other valid index starts only the preloaded
        ' clip on the layer named by cls.BGLayer.
        If IsNumeric(cls.shTargetSurface) AndAlso cls.shTargetSurface = 255 Then
            Dim surfCount As Integer = ucPlayCntrl.Length
            For i As Integer = 0 To surfCount - 1
                If Not ucPlayCntrl(i) Is Nothing Then
                    ' In the all-surfaces branch the thread check sits inside the loop. From a
                    ' worker thread, the whole call is re-queued at the first non-null control and
                    ' the method exits, so the loop runs in full once on the UI thread.
                    If mvp.InvokeRequired Then
                        Dim d As New PlayPreloaded_Delegate(AddressOf PlayPreloadedMedia_Sub)
                        Me.BeginInvoke(d, New Object() {cls})
                        Exit Sub
                    Else
                        Dim tempClip As New clsMediaButton()
                        Dim iPlayStatus As Int16 = -1
                        ' A status of 0 or below means nothing is preloaded. A clip at Paused or
                        ' above starts, except ClipError, which is left alone so it is neither
                        ' played nor retried.
                        iPlayStatus = ucPlayCntrl(i).GetNextClipStatus(_3DLayers.BG_ClipLayer)
                        If iPlayStatus > 0 Then
                            If iPlayStatus >= _PlayerState.Paused And iPlayStatus <> _PlayerState.ClipError Then
                                ' One tempClip serves both layers. Only ShowOnBackgroundLayer
                                ' changes between the two calls, and that flag tells PlayNextClip
                                ' which layer to start.
                                tempClip.ShowOnBackgroundLayer = True
                                ucPlayCntrl(i).PlayNextClip(tempClip, False)
                            ElseIf iPlayStatus = _PlayerState.ClipError Then
                                'this is a loading clip, so dont play anything 
                                'and dont play it again
                            End If
                        End If
                        iPlayStatus = -1
                        iPlayStatus = ucPlayCntrl(i).GetNextClipStatus(_3DLayers.FG_ClipLayer)
                        If iPlayStatus > 0 Then
                            If iPlayStatus >= _PlayerState.Paused And iPlayStatus <> _PlayerState.ClipError Then
                                tempClip.ShowOnBackgroundLayer = False
                                ucPlayCntrl(i).PlayNextClip(tempClip, False)
                            ElseIf iPlayStatus = _PlayerState.ClipError Then
                                'this is a loading clip, so dont play anything 
                                'and dont play it again
                            End If
                        End If
                        tempClip = Nothing

                    End If
                End If
            Next
        ElseIf IsValidSurfaceIndex(cls.shTargetSurface) Then
            If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                If Me.mvp.InvokeRequired Then
                    Dim d As New PlayPreloaded_Delegate(AddressOf PlayPreloadedMedia_Sub)
                    Me.BeginInvoke(d, New Object() {cls})
                Else
                    Dim tempClip As clsMediaButton
                    tempClip = New clsMediaButton()
                    ' For a single surface no status is read. PlayNextClip is called on the
                    ' requested layer whatever that layer holds.
                    tempClip.ShowOnBackgroundLayer = cls.BGLayer

                    ucPlayCntrl(cls.shTargetSurface).PlayNextClip(tempClip, False)

                    tempClip = Nothing
                End If
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayPreLoadedVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayPreLoadedVideoCommand, UcExternalCntrl_TCP2.PlayPreLoadedVideoCommand
        Me.PlayPreloadedMedia_Sub(cls)
    End Sub
#End Region
#Region "External Control - pass playlist to : BUg"

    ''' <summary>
    ''' Bug commands take the same PassMedia_Sub path as video, with cls.BGLayer choosing the layer.
    ''' </summary>
    Private Sub UcExternalCntrl_TCP1_PlayBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayBugCommand, UcExternalCntrl_TCP2.PlayBugCommand
        Me.PassMedia_Sub(cls)
    End Sub
    Private Delegate Sub Play_BugPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub Pass2Del_PlayBugPL(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If IsValidSurfaceIndex(cls.shTargetSurface) Then
            If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                If Me.mvp.InvokeRequired Then
                    Dim d As New Play_BugPL_Delegate(AddressOf Pass2Del_PlayBugPL)
                    Me.BeginInvoke(d, New Object() {cls})
                Else
                    ' The playlist path, loop flag, layer, transition, audio and resize come from
                    ' cls. "Bicubic" and 0.5 are fixed for every remote playlist.
                    ucPlayCntrl(cls.shTargetSurface).PassPlayList(cls.FilePath, cls.Looping, cls.BGLayer, cls.TransitionName, "Bicubic", 0.5, cls.AudioEnabled, cls.ResizeOption)
                End If
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayBugPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayBugPlaylistCommand, UcExternalCntrl_TCP2.PlayBugPlaylistCommand
        Me.Pass2Del_PlayBugPL(cls)

    End Sub
#End Region
#Region "External Control - pass playlist to : video"
    Private Delegate Sub Play_VidPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub Pass2Del_PlayVideoPL(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If IsValidSurfaceIndex(cls.shTargetSurface) Then
            If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                If Me.mvp.InvokeRequired Then
                    Dim d As New Play_VidPL_Delegate(AddressOf Pass2Del_PlayVideoPL)
                    Me.BeginInvoke(d, New Object() {cls})
                Else
                    ' Makes the same call as the bug playlist path, so the two commands differ
                    ' only in which event raised them.
                    ucPlayCntrl(cls.shTargetSurface).PassPlayList(cls.FilePath, cls.Looping, cls.BGLayer, cls.TransitionName, "Bicubic", 0.5, cls.AudioEnabled, cls.ResizeOption)
                End If
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayVideoPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayVideoPlaylistCommand, UcExternalCntrl_TCP2.PlayVideoPlaylistCommand
        Me.Pass2Del_PlayVideoPL(cls)
    End Sub
#End Region
#Region "External Control - pass playlist to : audio"

    Private Delegate Sub Play_AudioPL_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub Pass2Del_PlayAudioPL(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        ' Audio commands carry no target surface, so no index check is made. Marshalling is
        ' decided by the audio control's InvokeRequired rather than mvp's.
        If Me.Uc_Audio1.InvokeRequired Then
            Dim d As New Play_AudioPL_Delegate(AddressOf Pass2Del_PlayAudioPL)
            Me.BeginInvoke(d, New Object() {cls})
        Else
            ' Only FilePath and Looping are used from the command; the other fields of cls are
            ' ignored here.
            Uc_Audio1.PassPlayList(cls.FilePath, cls.Looping)
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayAudioPlaylistCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayAudioPlaylistCommand, UcExternalCntrl_TCP2.PlayAudioPlaylistCommand
        Me.Pass2Del_PlayAudioPL(cls)
    End Sub
#End Region
#Region "External Control - pass vidoe to audio"
    Private Delegate Sub PassAudio_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub PassAudio_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If Me.Uc_Audio1.InvokeRequired Then
            Dim d As New PassAudio_Delegate(AddressOf PassAudio_Sub)
            Me.BeginInvoke(d, New Object() {cls})
        Else
            ' Plays the file with the command's looping flag, while the three trailing Boolean
            ' arguments are fixed.
            Uc_Audio1.PassMedia(cls.FilePath, cls.Looping, True, False, False)
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_PlayAudioCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.PlayAudioCommand, UcExternalCntrl_TCP2.PlayAudioCommand
        Me.PassAudio_Sub(cls)
    End Sub
#End Region
#Region "External Control - stop all"


    Private Delegate Sub StopMedia_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    ''' <summary>
    ''' Stops one layer on one surface: background video when cls.BGLayer is set, otherwise
    ''' foreground video. Unlike F2 and F5, it does not check Locked.
    ''' </summary>
    Private Sub StopMedia_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If IsValidSurfaceIndex(cls.shTargetSurface) Then
            If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                If Me.mvp.InvokeRequired Then
                    Dim d As New StopMedia_Delegate(AddressOf StopMedia_Sub)
                    Me.BeginInvoke(d, New Object() {cls})
                Else
                    If cls.BGLayer Then
                        ucPlayCntrl(cls.shTargetSurface).StopBGV(False)
                    Else
                        ucPlayCntrl(cls.shTargetSurface).StopFGV(False)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_StopAllCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.StopVideoCommand, UcExternalCntrl_TCP2.StopVideoCommand
        ' A null control array ends the command before StopMedia_Sub is reached.
        If Me.ucPlayCntrl Is Nothing Then Exit Sub
        Me.StopMedia_Sub(cls)
    End Sub

#End Region
#Region "External Control - stop Bug"

    Private Delegate Sub StopBug_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    ''' <summary>
    ''' Hides the background bug when cls.BGLayer is set, otherwise the foreground bug, on the
    ''' single addressed surface.
    ''' </summary>
    Private Sub StopBug_Sub(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
        If IsValidSurfaceIndex(cls.shTargetSurface) Then
            If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                If Me.mvp.InvokeRequired Then
                    Dim d As New StopBug_Delegate(AddressOf StopBug_Sub)
                    Me.BeginInvoke(d, New Object() {cls})
                Else
                    If cls.BGLayer Then
                        ucPlayCntrl(cls.shTargetSurface).Hide_BGBug(False)
                    Else
                        ucPlayCntrl(cls.shTargetSurface).Hide_FGBug(False)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_StopBugCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.StopBugCommand, UcExternalCntrl_TCP2.StopBugCommand
        If Me.ucPlayCntrl Is Nothing Then Exit Sub
        Me.StopBug_Sub(cls)

    End Sub
#End Region
#Region "External Control - stop audio"

    Private Delegate Sub StopAudio_Delegate()
    Private Sub StopAudio_Sub()
        ' This path takes no argument, so the delegate is queued with BeginInvoke and no parameter
        ' array.
        If Me.Uc_Audio1.InvokeRequired Then
            Dim d As New StopAudio_Delegate(AddressOf StopAudio_Sub)
            Me.BeginInvoke(d)
        Else
            Uc_Audio1.StopAudio()
        End If
    End Sub
    Private Sub UcExternalCntrl_TCP1_StopAudioCommand() Handles UcExternalCntrl_TCP1.StopAudioCommand, UcExternalCntrl_TCP2.StopAudioCommand
        Me.StopAudio_Sub()
    End Sub
#End Region
#Region "External Control - SetVBL"


    Private Sub UcExternalCntrl_TCP1_SetVBLCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetVBLCommand, UcExternalCntrl_TCP2.SetVBLCommand
        If cls Is Nothing Then Exit Sub
        ' The variable name, value and description go straight to the watcher control, with no
        ' thread marshalling done here.
        UcRegKeyWatcher1.SetVariable(cls.TargetVariable, cls.VariableValue, cls.VariableDescription)

    End Sub
#End Region
#Region "External Control - send switcher input"

    Private Sub UcExternalCntrl_TCP1_SetSwitcherInput(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetSwitcherInput, UcExternalCntrl_TCP2.SetSwitcherInput
        If cls Is Nothing Then
            Exit Sub
        Else
            ' Empty or non-numeric targets are dropped before reaching setSwitcherInput. The
            ' target is not checked against the surface count. The number is passed as the input
            ' and cls.TransitionName as the transition, like F9 to F12, which pass an input number
            ' with "Cut".
            If cls.shTargetSurface = "" Then Exit Sub
            If Not IsNumeric(cls.shTargetSurface) Then
                Exit Sub
            End If
            setSwitcherInput(cls.shTargetSurface, cls.TransitionName)
        End If

    End Sub
#End Region
#Region "External Control - set brightness"

    Private Sub UcExternalCntrl_TCP1_SetBrightCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetBrightCommand, UcExternalCntrl_TCP2.SetBrightCommand
        If cls Is Nothing Then Exit Sub
        ' _NONE, and any mode not listed in the Select, leaves brightness unchanged.
        If Not cls.BrightnessMode = ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._NONE Then
            Select Case cls.BrightnessMode
                Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._Daytime
                    SetBrightness_DayTime()
                Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._NightTime
                    SetBrightness_NightTime()
                Case ucExternalCntrl_TCP.clsRemoteClipOption.BrightnessModes._BlackOut
                    SetBrightness_Black()
            End Select
        End If
    End Sub
#End Region
#Region "External Control - set stats player"

    Private Sub UcExternalCntrl_TCP1_SetStatsPlayerCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetStatsPlayerCommand, UcExternalCntrl_TCP2.SetStatsPlayerCommand
        If cls Is Nothing Then Exit Sub

        ' Both name and team must be non-blank after trimming. Team "h " trims and uppercases to
        ' "H" and selects the home roster. "G" selects the other roster, and any other value drops
        ' the command.
        If String.IsNullOrEmpty(cls.HeadShotName.Trim) = False And String.IsNullOrEmpty(cls.HeadShotTeam.Trim) = False Then
            Dim bHomeTeam As Boolean = False
            If cls.HeadShotTeam.Trim.ToUpper = "H" Then
                bHomeTeam = True
            ElseIf cls.HeadShotTeam.Trim.ToUpper = "G" Then
                bHomeTeam = False
            Else
                Exit Sub
            End If
            ' The player name is passed untrimmed, exactly as the command supplied it.
            UcStatCrew1.SetSelectedPlayerFromRoster(bHomeTeam, cls.HeadShotName)
        End If
    End Sub
#End Region
#Region "external control - send hot key"

    Private Sub UcExternalCntrl_TCP1_SetHotkeyCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetHotkeyCommand, UcExternalCntrl_TCP2.SetHotkeyCommand
        If cls Is Nothing Then Exit Sub

        ' The length test uses the untrimmed value, so exactly one character is required. "a" is
        ' sent as "A", while " a" or "ab" are ignored, and a lone space fails the empty check
        ' after trimming.
        If String.IsNullOrEmpty(cls.Hotkey.Trim) = False And cls.Hotkey.Length = 1 Then
            SendHotKeyToButtons(cls.Hotkey.Trim.ToUpper)
        End If

    End Sub
#End Region
#Region "external control - set live"

    Private Delegate Sub SetLiveVideoCommand_Delegate(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption)
    Private Sub UcExternalCntrl_TCP1_SetLiveVideoCommand(ByVal cls As ucExternalCntrl_TCP.clsRemoteClipOption) Handles UcExternalCntrl_TCP1.SetLiveVideoCommand, UcExternalCntrl_TCP2.SetLiveVideoCommand
        If cls Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(cls.shTargetSurface) = False Then
            If IsValidSurfaceIndex(cls.shTargetSurface) Then
                If Not ucPlayCntrl(cls.shTargetSurface) Is Nothing Then
                    If Me.mvp.InvokeRequired Then
                        ' The handler queues itself, so the UI-thread pass repeats the same checks
                        ' before toggling.
                        Dim d As New SetLiveVideoCommand_Delegate(AddressOf UcExternalCntrl_TCP1_SetLiveVideoCommand)
                        Me.BeginInvoke(d, New Object() {cls})
                    Else
                        ' Toggles live on that one surface only. Unlike F1, no Locked check is
                        ' made.
                        ucPlayCntrl(cls.shTargetSurface).ToggleLiveOnOff()
                    End If
                End If
            End If
        End If

    End Sub

#End Region
#Region "external controller toggle live"

    ''' <summary>
    ''' Starts the first remote controller on TCP. Serial is used only when the TCP setting is
    ''' blank, "NONE" or lacks a colon. Each setting must be non-blank, not "NONE" and contain a
    ''' colon, and the port is the text after the first colon.
    ''' </summary>
    Private Sub IntExternalControl()

        If Not glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper = "NONE" And Not glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper = "" And glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Contains(":") Then
            LOG.AddMSG("Attemping to enable RemoteTCPPort", False)
            Dim iPortIndex As Integer


            ' For example, "TCP:5000" has its colon at index 3, so iPortIndex is 4 and
            ' Substring(4, 8 - 4) yields "5000". A value ending in a colon gives an empty port,
            ' and the server is not started.
            iPortIndex = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.IndexOf(":") + 1
            If iPortIndex > 0 Then
                Dim sTempPort As String = ""
                Dim bShowErrorMsg As Boolean = False
                Try
                    Dim ilen As Integer = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Length
                    sTempPort = glob_ProgramSettings.RemoteTCPPort.Trim.ToUpper.Substring(iPortIndex, ilen - iPortIndex)
                Catch ex As Exception
                    LOG.AddMSG("Error setting port number for RemoteTCPPort", True)
                    bShowErrorMsg = True
                End Try
                If bShowErrorMsg Then
                    Exit Sub
                End If

                If Not sTempPort = "" Then
                    ' The port and media directory are set before ServerListening is switched on,
                    ' so the server starts with both in place.
                    UcExternalCntrl_TCP1.TCPPort = sTempPort
                    LOG.AddMSG("tcp port = " & sTempPort, False)
                    UcExternalCntrl_TCP1.MediaDir = MediaDir
                    LOG.AddMSG("Media Dir = " & MediaDir, False)
                    UcExternalCntrl_TCP1.ServerListening = True
                    LOG.AddMSG("Starting TCP Server...", False)
                End If
            Else
                LOG.AddMSG("RemoteTCPPort missing colon", False)
                'finish loading, do not need to start TCP control
                Exit Sub
            End If
        ElseIf Not glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper = "NONE" And Not glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper = "" And glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper.Contains(":") Then
            LOG.AddMSG("Attemping to enable RemoteCOMPort", False)
            Dim iComPortIndex As Integer

            ' For example, "COM:3" yields "3", which is opened as "COM3". The text is uppercased
            ' first, so any letters after the colon arrive uppercase.
            iComPortIndex = glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper.IndexOf(":") + 1
            If iComPortIndex > 0 Then
                Dim sTempPort As String = ""
                Dim bShowErrorMsg As Boolean = False
                Try
                    Dim ilen As Integer = glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper.Length
                    sTempPort = glob_ProgramSettings.RemoteCOMPort.Trim.ToUpper.Substring(iComPortIndex, ilen - iComPortIndex)

                Catch ex As Exception
                    LOG.AddMSG("Error setting port number for RemoteCOMPort", True)
                    bShowErrorMsg = True
                End Try
                If bShowErrorMsg Then
                    Exit Sub
                End If


                If Not sTempPort = "" Then
                    UcExternalCntrl_TCP1.SetSerialPortName("COM" & sTempPort)
                    LOG.AddMSG("COM" & sTempPort, False)
                    UcExternalCntrl_TCP1.MediaDir = MediaDir
                    LOG.AddMSG("Media Dir " & MediaDir, False)
                    ' The port name and media directory are assigned before ListenOnSerialPort is
                    ' enabled.
                    UcExternalCntrl_TCP1.ListenOnSerialPort = True
                    LOG.AddMSG("Starting Serial Port...", False)
                End If
            Else
                LOG.AddMSG("RemoteCOMPort missing colon", False)
                'finish loading, do not need to start serial control
                Exit Sub
            End If
        End If

    End Sub
    Private Sub IntExternalControl2()
        ' The second controller always listens on fixed TCP port 12321 regardless of settings. Its
        ' events reach the same handlers as the first controller, since each Handles clause lists
        ' both.
        UcExternalCntrl_TCP2.TCPPort = 12321
        UcExternalCntrl_TCP2.ServerListening = True
    End Sub
#End Region

#End Region
#End Region
End Class
