''' <summary>
''' Dialog that edits the playback options of one media button: either a button on the current page,
''' chosen by index, or the program-wide clip behaviour settings, chosen by index -255. A caller
''' sets SelectedType and iSelectedBtn and then calls MatchToButton. That method fills the
''' transition and easing lists, shows only the option groups that apply to the media type, and
''' loads tmpMdaBtn's values into the controls. The CheckedChanged handlers only keep the
''' highlighted border on whichever radio button of each pair is checked. On OK,
''' Update_PublicClasses writes the control values back into tmpMdaBtn and hands it to
''' glob_ButtonAvailable, while Cancel drops tmpMdaBtn without writing anything.
''' </summary>
Public Class diaMediaBtnOptions
    ''' <summary>
    ''' Index into glob_ButtonPage.MediaButtons of the button being edited. -1 means none, and -255
    ''' selects glob_ProgramSettings.Clip_Behaviour instead of a page button. Any other negative
    ''' value makes MatchToButton stop before loading values.
    ''' </summary>
    Public iSelectedBtn As Integer = -1

    ''' <summary>
    ''' The button object the controls are loaded from and written back to. It is Nothing until
    ''' MatchToButton loads it, and Update_PublicClasses does nothing while it is Nothing.
    ''' </summary>
    Private tmpMdaBtn As clsMediaButton
    ''' <summary>
    ''' Media type that decides which option groups MatchToButton shows. None makes MatchToButton
    ''' return without touching the form.
    ''' </summary>
    Public SelectedType As ucMediaBtn.SRCTypes
    Public sCurrentBitmap As String = ""
    Private bTransitionWindowInitialized As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Must run before tmpMdaBtn and iSelectedBtn are cleared below, since it reads both: the
        ' control values go into tmpMdaBtn, and a value of -255 decides where a hot key change is
        ' stored.
        Call Update_PublicClasses()
        Me.iSelectedBtn = -1
        Me.tmpMdaBtn = Nothing
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Only the working object is dropped; on this path no control value is ever written back.
        Me.tmpMdaBtn = Nothing
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.iSelectedBtn = -1
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Expects SelectedType and iSelectedBtn to be set first. Groups are shown and values loaded
    ''' only when glob_Transitions and glob_EaseinCurves both exist and hold at least one item;
    ''' otherwise the two combos are just left empty.
    ''' </summary>
    Public Sub MatchToButton()
        If Me.SelectedType = ucMediaBtn.SRCTypes.None Then
            Exit Sub
        End If

        ' Cleared first so repeated calls do not stack duplicate entries in these two combos.
        ' Empty strings in the global lists are skipped.
        Me.cbx_Transitions.Items.Clear()
        Me.cbx_EasingCurves.Items.Clear()
        If (Not glob_Transitions Is Nothing) And (Not glob_EaseinCurves Is Nothing) Then
            If (glob_Transitions.Count > 0) And (glob_EaseinCurves.Count > 0) Then
                For Each tmpitem As String In glob_Transitions
                    If tmpitem <> "" Then Me.cbx_Transitions.Items.Add(tmpitem)
                Next
                For Each tmpitem As String In glob_EaseinCurves
                    If tmpitem <> "" Then Me.cbx_EasingCurves.Items.Add(tmpitem)
                Next


                '================================================================
                'Adjust UI based on media type
                Select Case Me.SelectedType
                    ' Each case sets all seven groups, so nothing from an earlier call carries
                    ' over. Audio shows only the loop group.
                    Case ucMediaBtn.SRCTypes.Audio
                        Me.gbox_Loop.Visible = True
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = False
                        Me.gbox_TransitionIN.Visible = False
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                    ' Image hides the loop choice and checks loop on. Once a button is loaded
                    ' below, its LoopMedia value replaces that setting.
                    Case ucMediaBtn.SRCTypes.Image
                        Me.gbox_Loop.Visible = False
                        Me.rbtn_LoopTrue.Checked = True
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = True
                        Me.gbox_TransitionIN.Visible = True
                        Me.gbox_CloseMethod.Visible = True
                        Me.gbox_ResizeOptions.Visible = True
                    Case ucMediaBtn.SRCTypes.Linked
                        Me.gbox_Loop.Visible = True
                        Me.gbox_Audio.Visible = True
                        Me.gbox_AutoClose.Visible = True
                        Me.gbox_Layer.Visible = True
                        Me.gbox_TransitionIN.Visible = True
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                    Case ucMediaBtn.SRCTypes.Playlist, ucMediaBtn.SRCTypes.VideoPlaylist
                        Me.gbox_Loop.Visible = True
                        Me.gbox_Audio.Visible = True
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = True
                        Me.gbox_TransitionIN.Visible = True
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = True
                    Case ucMediaBtn.SRCTypes.BugPlaylist
                        Me.gbox_Loop.Visible = True
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = True
                        Me.gbox_TransitionIN.Visible = True
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                    Case ucMediaBtn.SRCTypes.AudioPlaylist
                        Me.gbox_Loop.Visible = True
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = False
                        Me.gbox_TransitionIN.Visible = False
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                    Case ucMediaBtn.SRCTypes.Video
                        Me.gbox_Loop.Visible = True
                        Me.gbox_Audio.Visible = True
                        Me.gbox_AutoClose.Visible = True
                        Me.gbox_Layer.Visible = True
                        Me.gbox_TransitionIN.Visible = True
                        Me.gbox_CloseMethod.Visible = True
                        Me.gbox_ResizeOptions.Visible = True
                    Case ucMediaBtn.SRCTypes.Template
                        Me.gbox_Loop.Visible = False
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = True
                        Me.gbox_TransitionIN.Visible = True
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                    ' Remote and any unlisted type hide every one of the seven groups.
                    Case ucMediaBtn.SRCTypes.Remote
                        Me.gbox_Loop.Visible = False
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = False
                        Me.gbox_TransitionIN.Visible = False
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                    Case Else
                        Me.gbox_Loop.Visible = False
                        Me.gbox_Audio.Visible = False
                        Me.gbox_AutoClose.Visible = False
                        Me.gbox_Layer.Visible = False
                        Me.gbox_TransitionIN.Visible = False
                        Me.gbox_CloseMethod.Visible = False
                        Me.gbox_ResizeOptions.Visible = False
                End Select
                '================================================================

                If Me.iSelectedBtn < 0 And Me.iSelectedBtn <> -255 Then Exit Sub
                ' For -255 the test becomes Length >= -254, which always holds, so the clip
                ' behaviour path does not depend on the page size. For index 3 the page needs at
                ' least 4 buttons.
                If glob_ButtonPage.MediaButtons.Length >= (Me.iSelectedBtn + 1) Then
                    If Me.iSelectedBtn = -255 Then
                        ' The clip behaviour object is used without the serialize/deserialize
                        ' step, and the hot key group is hidden for it.
                        Me.tmpMdaBtn = glob_ProgramSettings.Clip_Behaviour
                        Me.myGbx_HotKey.Visible = False
                        Me.cbox_HotKeyValue.SelectedItem = "NONE"
                    Else
                        Me.myGbx_HotKey.Visible = True
                        ' A copy is edited, so Cancel leaves the button as it was. OK puts the copy in
                        ' its place on the page (glob_ButtonAvailable in Update_PublicClasses).
                        Dim sJSON As String = ""
                        ' If serializing fails, no deserialize happens and tmpMdaBtn keeps
                        ' whatever value it already had.
                        If glob_JSON_SerializeObject(glob_ButtonPage.MediaButtons(Me.iSelectedBtn), sJSON) Then glob_JSON_DeserializeObject(sJSON, Me.tmpMdaBtn)
                    End If
                    ' Both radio buttons are set explicitly and their borders painted here,
                    ' because the CheckedChanged handlers only repaint when a value actually
                    ' changes.
                    Me.rbtn_LoopTrue.Checked = Me.tmpMdaBtn.LoopMedia
                    If Me.rbtn_LoopTrue.Checked Then
                        Me.rbtn_LoopTrue.FlatAppearance.BorderColor = Color.LightYellow
                    Else
                        Me.rbtn_LoopTrue.FlatAppearance.BorderColor = Color.Black
                    End If
                    Me.rbtn_LoopFalse.Checked = Not Me.tmpMdaBtn.LoopMedia
                    If Me.rbtn_LoopFalse.Checked Then
                        Me.rbtn_LoopFalse.FlatAppearance.BorderColor = Color.LightYellow
                    Else
                        Me.rbtn_LoopFalse.FlatAppearance.BorderColor = Color.Black
                    End If


                    Dim i As Integer = -1

                    i = -1
                    ' FindString is a case-insensitive prefix match, so a stored name selects the
                    ' first item that starts with it. With no match, the freshly cleared combo
                    ' stays without a selection.
                    i = Me.cbx_Transitions.FindString(Me.tmpMdaBtn.TransitionName)
                    If i >= 0 Then Me.cbx_Transitions.SelectedIndex = i

                    i = -1
                    i = Me.cbx_EasingCurves.FindString(Me.tmpMdaBtn.TransitionCurve)
                    If i >= 0 Then Me.cbx_EasingCurves.SelectedIndex = i

                    Me.txtDuration.Text = Me.tmpMdaBtn.TransitionDuration.ToString

                    ' A ResizeMethod outside the three known values leaves all three buttons
                    ' unchecked, and then none of the borders below is changed.
                    Select Case Me.tmpMdaBtn.ResizeMethod
                        Case g_ResizeMethods.g_Resize_NoScalingRatio
                            Me.rbtn_stretch.Checked = True
                            Me.rbtn_AutoZoom.Checked = False
                            Me.rbtn_ZoomCrop.Checked = False
                        Case g_ResizeMethods.g_Resize_Autozoom
                            Me.rbtn_stretch.Checked = False
                            Me.rbtn_AutoZoom.Checked = True
                            Me.rbtn_ZoomCrop.Checked = False
                        Case g_ResizeMethods.g_Resize_ZoomCrop
                            Me.rbtn_stretch.Checked = False
                            Me.rbtn_AutoZoom.Checked = False
                            Me.rbtn_ZoomCrop.Checked = True
                        Case Else
                            Me.rbtn_stretch.Checked = False
                            Me.rbtn_AutoZoom.Checked = False
                            Me.rbtn_ZoomCrop.Checked = False
                    End Select
                    If Me.rbtn_stretch.Checked Then
                        Me.rbtn_stretch.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
                        Me.rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
                    ElseIf Me.rbtn_AutoZoom.Checked Then
                        Me.rbtn_AutoZoom.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_stretch.FlatAppearance.BorderColor = Color.Black
                        Me.rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
                    ElseIf Me.rbtn_ZoomCrop.Checked Then
                        Me.rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
                        Me.rbtn_stretch.FlatAppearance.BorderColor = Color.Black
                    End If

                    ' The stored integer is used directly as the combo index, so the item order in
                    ' cbx_StopMethods must match the ClipStopMethod values. Update_PublicClasses
                    ' reads the index back the same way.
                    Me.cbx_StopMethods.SelectedIndex = Me.tmpMdaBtn.ClipStopMethod

                    Try
                        ' FileInfo throws on an empty or malformed path; the catch keeps the title
                        ' unchanged. For a path ending in intro.mp4 the title gains " -
                        ' intro.mp4".
                        Dim tmpFinfo As New System.IO.FileInfo(Me.tmpMdaBtn.SRC_Path)
                        If Not tmpFinfo Is Nothing Then
                            Me.Text = Me.Text & " - " & tmpFinfo.Name
                        End If
                    Catch ex As Exception

                    End Try


                    ' Same pattern as the loop pair: set both buttons, then paint the checked one
                    ' LightYellow and the other black.
                    Me.rbtn_BackgroundTrue.Checked = Me.tmpMdaBtn.ShowOnBackgroundLayer
                    Me.rbtn_BackgroundFalse.Checked = Not Me.tmpMdaBtn.ShowOnBackgroundLayer
                    If Me.rbtn_BackgroundTrue.Checked Then
                        Me.rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.Black
                    Else
                        Me.rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.Black
                    End If
                    Me.rbtn_RenderAudioTRUE.Checked = Me.tmpMdaBtn.RenderAudio
                    Me.rbtn_RenderAudioFALSE.Checked = Not Me.tmpMdaBtn.RenderAudio
                    If Me.rbtn_RenderAudioTRUE.Checked Then
                        Me.rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.Black
                    Else
                        Me.rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.Black
                    End If


                    Me.rbtn_AutoCloseTRUE.Checked = Me.tmpMdaBtn.AutoCloseAtEnd
                    Me.rbtn_AutoCloseFALSE.Checked = Not Me.tmpMdaBtn.AutoCloseAtEnd
                    If Me.rbtn_AutoCloseTRUE.Checked Then
                        Me.rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.Black
                    Else
                        Me.rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.LightYellow
                        Me.rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.Black
                    End If

                    ' Builds 37 entries: NONE, the digits 0 to 9 from codes &H30 to &H39, and A to
                    ' Z from &H41 to &H5A. Update_PublicClasses accepts only these same code
                    ' ranges.
                    Me.cbox_HotKeyValue.Items.Add("NONE")
                    For i = &H30 To &H39    'loop for 0-9
                        Me.cbox_HotKeyValue.Items.Add(Chr(i))
                    Next
                    For i = &H41 To &H5A    'loop for A-Z
                        Me.cbox_HotKeyValue.Items.Add(Chr(i))
                    Next

                    ' This normalises an empty hot key on tmpMdaBtn while loading; for a page button
                    ' that is the edited copy.
                    If Me.tmpMdaBtn.HotKeyChar = "" Then Me.tmpMdaBtn.HotKeyChar = "NONE"

                    i = -1
                    ' Exact, case-insensitive match after trimming and upper-casing, so a stored
                    ' "a " selects "A". A value not in the list leaves the selection unchanged.
                    i = Me.cbox_HotKeyValue.FindStringExact(Me.tmpMdaBtn.HotKeyChar.Trim.ToUpper)
                    If i >= 0 Then
                        Me.cbox_HotKeyValue.SelectedIndex = i
                    End If

                    ' Both bounds are checked before the swatch array is indexed: with 8 swatches,
                    ' only indices 0 to 7 recolour the label. FromArgb treats the stored integer
                    ' as a packed ARGB value.
                    If (Me.tmpMdaBtn.UserSelectedColorSwatch >= 0 And Not glob_ProgramSettings.iColorSwatches Is Nothing) Then
                        If glob_ProgramSettings.iColorSwatches.Length > Me.tmpMdaBtn.UserSelectedColorSwatch Then
                            Me.lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(Me.tmpMdaBtn.UserSelectedColorSwatch))
                        End If
                    End If

                    i = 0

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the control states into tmpMdaBtn and passes it to glob_ButtonAvailable. It does
    ''' nothing when no button was loaded.
    ''' </summary>
    Private Sub Update_PublicClasses()
        If Not Me.tmpMdaBtn Is Nothing Then

            With Me.tmpMdaBtn
                .LoopMedia = Me.rbtn_LoopTrue.Checked
                .ShowOnBackgroundLayer = Me.rbtn_BackgroundTrue.Checked
                .RenderAudio = Me.rbtn_RenderAudioTRUE.Checked
                .AutoCloseAtEnd = Me.rbtn_AutoCloseTRUE.Checked
                ' SelectedIndex is -1 when no stop method is selected, and that -1 is stored as it
                ' is.
                .ClipStopMethod = Me.cbx_StopMethods.SelectedIndex
            End With

            Dim blnvalue As Boolean = False
            ' A transition name is kept only if it matches a glob_Transitions entry, ignoring case
            ' and surrounding spaces; otherwise it becomes an empty string. The combo's trimmed
            ' text is what gets stored, so a typed " Abc " that matches entry "ABC" is saved as
            ' "Abc".
            For Each tmpitem As String In glob_Transitions
                If tmpitem.Trim.ToUpper = Me.cbx_Transitions.Text.Trim.ToUpper Then
                    blnvalue = True
                    Exit For
                End If
            Next
            If blnvalue Then

                Me.tmpMdaBtn.TransitionName = Me.cbx_Transitions.Text.Trim
            Else
                Me.tmpMdaBtn.TransitionName = ""
            End If

            blnvalue = False
            ' Same rule for the easing curve, checked against glob_EaseinCurves.
            For Each tmpitem As String In glob_EaseinCurves
                If tmpitem.Trim.ToUpper = Me.cbx_EasingCurves.Text.Trim.ToUpper Then
                    blnvalue = True
                    Exit For
                End If
            Next
            If blnvalue Then
                Me.tmpMdaBtn.TransitionCurve = Me.cbx_EasingCurves.Text.Trim
            Else
                Me.tmpMdaBtn.TransitionCurve = ""
            End If

            ' Non-numeric text falls back to 0.5, so "abc" or an empty box gives 0.5, while "2"
            ' gives 2.0.
            If IsNumeric(Me.txtDuration.Text) Then
                Me.tmpMdaBtn.TransitionDuration = CDbl(Me.txtDuration.Text)
            Else
                Me.tmpMdaBtn.TransitionDuration = 0.5
            End If

            ' If none of the three buttons is checked, ResizeMethod keeps the value it was loaded
            ' with.
            If Me.rbtn_stretch.Checked Then
                Me.tmpMdaBtn.ResizeMethod = g_ResizeMethods.g_Resize_NoScalingRatio
            ElseIf Me.rbtn_ZoomCrop.Checked Then
                Me.tmpMdaBtn.ResizeMethod = g_ResizeMethods.g_Resize_ZoomCrop
            ElseIf Me.rbtn_AutoZoom.Checked Then
                Me.tmpMdaBtn.ResizeMethod = g_ResizeMethods.g_Resize_Autozoom
            End If

            ' With no selection the hot key stays as loaded, which is "NONE" if it was empty at
            ' load time.
            If Me.cbox_HotKeyValue.SelectedIndex > -1 Then
                If Me.cbox_HotKeyValue.Items(Me.cbox_HotKeyValue.SelectedIndex).ToString.Trim.ToUpper = "NONE" Then
                    Me.tmpMdaBtn.HotKeyChar = "NONE"
                Else

                    ' Only the first character of the item is used, and its code must fall in the
                    ' digit or upper-case letter range. Any other character leaves HotKeyChar
                    ' unchanged.
                    Dim tmpChar As String = Me.cbox_HotKeyValue.Items(Me.cbox_HotKeyValue.SelectedIndex).ToString.Trim.ToUpper.Substring(0, 1)
                    Dim blnChartest As Boolean = False
                    If Asc(tmpChar) >= &H30 And Asc(tmpChar) <= &H39 Then blnChartest = True
                    If Asc(tmpChar) >= &H41 And Asc(tmpChar) <= &H5A Then blnChartest = True
                    If blnChartest Then
                        ' Clip_Behaviour is assigned only on this branch, when a digit or letter
                        ' is chosen, and before the new character is stored below. A page button
                        ' instead goes to glob_HotKey_ClearConfict, which receives tmpMdaBtn while
                        ' it still holds its previous HotKeyChar.
                        If Me.iSelectedBtn = -255 Then
                            glob_ProgramSettings.Clip_Behaviour = Me.tmpMdaBtn
                        Else
                            glob_HotKey_ClearConfict(Me.tmpMdaBtn, tmpChar)
                        End If
                        Me.tmpMdaBtn.HotKeyChar = tmpChar.Trim.ToUpper
                    End If
                End If
            End If

            Call glob_ButtonAvailable(Me.tmpMdaBtn, True)

        End If
    End Sub


    Private Sub btnClearHotKey_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearHotKey.Click
        ' Selecting NONE takes effect only on OK, when Update_PublicClasses stores "NONE" as the
        ' hot key.
        Me.cbox_HotKeyValue.SelectedItem = "NONE"
    End Sub

    ''' <summary>
    ''' The chosen swatch index is written to tmpMdaBtn at once; for a page button that is a copy,
    ''' kept only on OK. The label only recolours when the index lies within the swatch array.
    ''' </summary>
    Private Sub lblSelectedColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUserSelectedColor.Click
        Using tmpDialog As New diaColorSwatches
            Dim tmpResult As DialogResult = tmpDialog.ShowDialog(Me)
            ' The array is indexed only after this test confirms it exists and the chosen index is
            ' not negative.
            If (tmpResult = Windows.Forms.DialogResult.OK And tmpDialog.SelectedColorIndex >= 0 And Not glob_ProgramSettings.iColorSwatches Is Nothing) Then
                If glob_ProgramSettings.iColorSwatches.Length > tmpDialog.SelectedColorIndex Then
                    Me.lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(tmpDialog.SelectedColorIndex))
                End If

                If Not Me.tmpMdaBtn Is Nothing Then Me.tmpMdaBtn.UserSelectedColorSwatch = tmpDialog.SelectedColorIndex
            End If
            ' Close and Dispose are called here, and the Using block disposes the dialog again
            ' when it ends.
            tmpDialog.Close()
            tmpDialog.Dispose()
        End Using
    End Sub


    ''' <summary>
    ''' One handler serves all three resize buttons. It reads their current states rather than the
    ''' sender, so the result is the same whichever button raised the event. If none is checked, the
    ''' borders stay as they were.
    ''' </summary>
    Private Sub rbtn_stretch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_stretch.CheckedChanged, rbtn_ZoomCrop.CheckedChanged, rbtn_AutoZoom.CheckedChanged
        If Me.rbtn_stretch.Checked Then
            Me.rbtn_stretch.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
        ElseIf Me.rbtn_ZoomCrop.Checked Then
            Me.rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_stretch.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
        ElseIf Me.rbtn_AutoZoom.Checked Then
            Me.rbtn_AutoZoom.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_stretch.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Handles both buttons of the pair: the checked one gets the LightYellow border and the other
    ''' one black, matching what MatchToButton paints on load.
    ''' </summary>
    Private Sub rbtn_BackgroundTrue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_BackgroundTrue.CheckedChanged, rbtn_BackgroundFalse.CheckedChanged
        If Me.rbtn_BackgroundTrue.Checked Then
            Me.rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.Black
        Else
            Me.rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' Same border rule for the loop pair, whichever of the two buttons raised the event.
    ''' </summary>
    Private Sub rbtn_LoopTrue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_LoopTrue.CheckedChanged, rbtn_LoopFalse.CheckedChanged
        If Me.rbtn_LoopTrue.Checked Then
            Me.rbtn_LoopTrue.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_LoopFalse.FlatAppearance.BorderColor = Color.Black
        Else
            Me.rbtn_LoopTrue.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_LoopFalse.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' Same border rule for the render audio pair.
    ''' </summary>
    Private Sub rbtn_RenderAudioTRUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_RenderAudioTRUE.CheckedChanged, rbtn_RenderAudioFALSE.CheckedChanged
        If Me.rbtn_RenderAudioTRUE.Checked Then
            Me.rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.Black
        Else
            Me.rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' Same border rule for the auto close pair.
    ''' </summary>
    Private Sub rbtn_AutoCloseTRUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_AutoCloseTRUE.CheckedChanged, rbtn_AutoCloseFALSE.CheckedChanged
        If Me.rbtn_AutoCloseTRUE.Checked Then
            Me.rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.LightYellow
            Me.rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.Black
        Else
            Me.rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.Black
            Me.rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub
End Class
