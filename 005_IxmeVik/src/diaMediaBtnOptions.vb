' Edits the playback options of one media button on the current button page. A caller sets
' SelectedType and iSelectedBtn, then calls MatchToButton, which fills the transition lists, shows
' only the option groups that apply to the type, deep-copies the page button into tmpMdaBtn and
' loads its values into the controls. OK writes the control values back into the copy, hands it to
' glob_ButtonAvailable and refreshes the main form's current tab; when chkSetToDefault is ticked
' it also stores the visible options as the saved clip defaults. Cancel drops the copy, and both
' paths reset iSelectedBtn to -1 and dispose the form.
Imports System.IO
Public Class diaMediaBtnOptions

    'An Index of the SelectedButton ID within the selected ButtonPage
    Public iSelectedBtn As Integer = -1
    ''' <summary>
    ''' This is a copy of the button being edited, which OK puts back on the page. It is Nothing
    ''' before MatchToButton and again after OK or Cancel.
    ''' </summary>
    Dim tmpMdaBtn As clsMediaButton
    ''' <summary>
    ''' Chooses which option groups SetUIBasedOnButtonType shows. MatchToButton does nothing while
    ''' it is None, so it must be set before that call.
    ''' </summary>
    Public SelectedType As ucMediaBtn.SRCTypes
    Public sCurrentBitmap As String = ""
    Dim bTransitionWindowInitialized As Boolean
#Region "Control Events"

    ''' <summary>
    ''' Update_PublicClasses runs first so the copy holds the on-screen values. ApplyValuesToDefault
    ''' then reads the copy's colour swatch, which is why tmpMdaBtn is cleared only after it.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Update_PublicClasses()
        If chkSetToDefault.Checked Then ApplyValuesToDefault()
        ' The index and the copy are both cleared, so the closed form holds neither the button
        ' position nor the edited copy.
        iSelectedBtn = -1
        tmpMdaBtn = Nothing
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the saved clip defaults from the dialog. It starts from
    ''' glob_ProgramSettings.Clip_Behaviour and overwrites only the options whose group box is
    ''' visible for this button type, so hidden groups keep their earlier default values. For
    ''' example, an Audio button shows only the loop group, so only LoopMedia changes, along with
    ''' the colour swatch and hotkey that are always set.
    ''' </summary>
    Private Sub ApplyValuesToDefault()
        Dim DefaultClipBehaviour As New clsMediaButton
        ' Any value not set below comes from the defaults already stored in the program settings.
        DefaultClipBehaviour = glob_ProgramSettings.Clip_Behaviour


        'Properties are simar to the Buttone colors settings.
        'Set High-Level  Properties Accordingly ,
        'glob_MediaButton_ApplyDefaultProperties() will pick up your settings i.e. Fade in duration and such

        DefaultClipBehaviour.UserSelectedColorSwatch = tmpMdaBtn.UserSelectedColorSwatch
        ' Names are taken from the combo text as typed. Unlike Update_PublicClasses, they are not
        ' checked against glob_Transitions or glob_EaseinCurves.
        If gbox_TransitionIN.Visible Then
            DefaultClipBehaviour.TransitionCurve = Me.cbx_EasingCurves.Text.Trim
            DefaultClipBehaviour.TransitionName = Me.cbx_Transitions.Text.Trim
            ' A non-numeric or empty duration falls back to 0.5, the same fallback
            ' Update_PublicClasses uses.
            If IsNumeric(Me.txtDuration.Text) Then
                DefaultClipBehaviour.TransitionDuration = CDbl(Me.txtDuration.Text)
            Else
                DefaultClipBehaviour.TransitionDuration = 0.5
            End If
        End If
        If gbox_ResizeOptions.Visible Then
            ' If none of the three resize buttons is checked, the stored ResizeMethod stays as it
            ' was.
            If rbtn_stretch.Checked Then
                DefaultClipBehaviour.ResizeMethod = _ResizeOptions._Stretch
            ElseIf rbtn_ZoomCrop.Checked Then
                DefaultClipBehaviour.ResizeMethod = _ResizeOptions._ZoomAndCrop
            ElseIf rbtn_AutoZoom.Checked Then
                DefaultClipBehaviour.ResizeMethod = _ResizeOptions._AutoZoom
            End If
        End If
        If gbox_Loop.Visible Then
            DefaultClipBehaviour.LoopMedia = Me.rbtn_LoopTrue.Checked
        End If
        If gbox_Layer.Visible Then
            DefaultClipBehaviour.ShowOnBackgroundLayer = Me.rbtn_BackgroundTrue.Checked
        End If
        If gbox_Audio.Visible Then
            DefaultClipBehaviour.RenderAudio = Me.rbtn_RenderAudioTRUE.Checked
        End If
        If gbox_AutoClose.Visible Then
            DefaultClipBehaviour.AutoCloseAtEnd = Me.rbtn_AutoCloseTRUE.Checked
        End If
        ' The default always gets NONE, whatever key the dialog shows, so the edited hotkey never
        ' becomes a default.
        DefaultClipBehaviour.HotKeyChar = "NONE"
        If gbox_CloseMethod.Visible Then

            ' The combo index is cast straight to StopClipMethod, so the order of the combo items
            ' must match the enum values.
            DefaultClipBehaviour.ClipStopMethod = CType(Me.cbx_StopMethods.SelectedIndex, clsMediaButton.StopClipMethod)

        End If
        'We Won't set these default properties... as these should be set at Factory Defaults
        DefaultClipBehaviour.ButtonSchedule = Nothing
        ' Identity, source, schedule and remote fields are blanked, so the stored default carries
        ' only behaviour settings.
        DefaultClipBehaviour.ButtonGUID = String.Empty
        DefaultClipBehaviour.ButtonItemNumber = -255
        DefaultClipBehaviour.VideoDestination = String.Empty
        DefaultClipBehaviour.SRC_Path = String.Empty
        DefaultClipBehaviour.SRC_Type = clsMediaButton.SRCTypes.None
        DefaultClipBehaviour.ImageDelay = 0
        DefaultClipBehaviour.ThumbnailPath = String.Empty
        DefaultClipBehaviour.ButtonDescription = String.Empty
        DefaultClipBehaviour.BGColor = 0
        DefaultClipBehaviour.RTD1_Subscription = String.Empty
        DefaultClipBehaviour.RTD2_Subscription = String.Empty
        DefaultClipBehaviour.AutoStart = True
        DefaultClipBehaviour.Remote_Command = String.Empty
        DefaultClipBehaviour.Remote_SurfaceIndex = -1
        DefaultClipBehaviour.Remote_SurfaceName = String.Empty
        DefaultClipBehaviour.Remote_PrimaryIP = String.Empty
        DefaultClipBehaviour.Remote_BackupIP = String.Empty


        'Save Current settings to clip Behaviour branch of all your settings.
        'Applying to program settings and saving to disk.
        glob_ProgramSettings.Clip_Behaviour = DefaultClipBehaviour
        SaveGlobProgramSettings()

    End Sub


    ''' <summary>
    ''' Applies the saved user defaults to the copy through glob_MediaButton_ApplyDefaultProperties,
    ''' then redraws the controls from it. Nothing happens if the settings, the stored defaults or
    ''' the copy are missing. The page button itself changes only if OK is pressed later.
    ''' </summary>
    Private Sub btnLoadDefaultProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadDefaultProperties.Click
        If glob_ProgramSettings IsNot Nothing Then
            If glob_ProgramSettings.Clip_Behaviour IsNot Nothing Then


                If tmpMdaBtn IsNot Nothing Then
                    glob_MediaButton_ApplyDefaultProperties(tmpMdaBtn)
                    Call MatchDialogUIToButtonProperties()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the copy's behaviour options to the values a fresh clsMediaButton holds, leaving its
    ''' source, identity and hotkey untouched, then reloads the controls. tmpMdaBtn must already be
    ''' set by MatchToButton before this handler runs.
    ''' </summary>
    Private Sub btnLoadFactoryDefaultProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadFactoryDefaultProperties.Click
        Dim tmpDefaults As New clsMediaButton

        With tmpMdaBtn
            .UserSelectedColorSwatch = tmpDefaults.UserSelectedColorSwatch

            .TransitionCurve = tmpDefaults.TransitionCurve
            .TransitionDuration = tmpDefaults.TransitionDuration
            .TransitionName = tmpDefaults.TransitionName
            .ResizeMethod = tmpDefaults.ResizeMethod
            .LoopMedia = tmpDefaults.LoopMedia
            .ShowOnBackgroundLayer = tmpDefaults.ShowOnBackgroundLayer
            .RenderAudio = tmpDefaults.RenderAudio
            .AutoCloseAtEnd = tmpDefaults.AutoCloseAtEnd


            .ClipStopMethod = tmpDefaults.ClipStopMethod

        End With


        Call MatchDialogUIToButtonProperties()
    End Sub

    ''' <summary>
    ''' Closes without calling Update_PublicClasses, so the page button keeps the values it had
    ''' before the dialog opened.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        tmpMdaBtn = Nothing
        DialogResult = Windows.Forms.DialogResult.Cancel
        iSelectedBtn = -1
        Me.Close()
        Me.Dispose()

    End Sub

#End Region

#Region "MDaBtnBag"

    ''' <summary>
    ''' Refills both combo boxes from glob_Transitions and glob_EaseinCurves, skipping empty
    ''' entries. Both boxes are cleared first. If either global list is Nothing or empty, neither
    ''' box gets any items, and MatchDialogUIToButtonProperties then finds no match and leaves them
    ''' unselected.
    ''' </summary>
    Private Sub LoadTransitions()

        Dim tmpTransition As String

        Me.cbx_Transitions.Items.Clear()
        Me.cbx_EasingCurves.Items.Clear()
        If glob_Transitions IsNot Nothing And glob_EaseinCurves IsNot Nothing Then
            If glob_Transitions.Count > 0 And glob_EaseinCurves.Count > 0 Then
                For Each tmpTransition In glob_Transitions
                    If tmpTransition <> "" Then Me.cbx_Transitions.Items.Add(tmpTransition)
                Next

                For Each tmpTransition In glob_EaseinCurves
                    If tmpTransition <> "" Then Me.cbx_EasingCurves.Items.Add(tmpTransition)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows only the option groups that apply to SelectedType. This matters beyond looks:
    ''' ApplyValuesToDefault copies only visible groups into the defaults, while
    ''' Update_PublicClasses writes every group. VideoPlaylist and Playlist share one layout. A type
    ''' not listed here also hides myGbx_Properties, which no other case sets visible again.
    ''' </summary>
    Private Sub SetUIBasedOnButtonType()
        Select Case SelectedType
            Case ucMediaBtn.SRCTypes.Audio
                gbox_Loop.Visible = True
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = False
                gbox_TransitionIN.Visible = False
                gbox_CloseMethod.Visible = False 'Reserved for Video
                gbox_ResizeOptions.Visible = False
            Case ucMediaBtn.SRCTypes.Image
                gbox_Loop.Visible = False 'disable looping
                Me.rbtn_LoopTrue.Checked = True
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = True
                gbox_TransitionIN.Visible = True
                gbox_CloseMethod.Visible = True
                gbox_ResizeOptions.Visible = True
            Case ucMediaBtn.SRCTypes.Linked
                gbox_Loop.Visible = True
                gbox_Audio.Visible = True
                gbox_AutoClose.Visible = True
                gbox_Layer.Visible = True
                gbox_TransitionIN.Visible = True
                gbox_CloseMethod.Visible = False 'Reserved for Video
                gbox_ResizeOptions.Visible = False
            Case ucMediaBtn.SRCTypes.VideoPlaylist, ucMediaBtn.SRCTypes.Playlist
                gbox_Loop.Visible = True
                gbox_Audio.Visible = True
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = True
                gbox_TransitionIN.Visible = True
                gbox_CloseMethod.Visible = False 'Reserved for Video
                gbox_ResizeOptions.Visible = True

            Case ucMediaBtn.SRCTypes.BugPlaylist
                gbox_Loop.Visible = True
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = True
                gbox_TransitionIN.Visible = True
                gbox_CloseMethod.Visible = False
                gbox_ResizeOptions.Visible = False
            Case ucMediaBtn.SRCTypes.AudioPlaylist
                gbox_Loop.Visible = True
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = False
                gbox_TransitionIN.Visible = False
                gbox_CloseMethod.Visible = False 'Reserved for Video 
                gbox_ResizeOptions.Visible = False

            Case ucMediaBtn.SRCTypes.Video


                gbox_Loop.Visible = True
                gbox_Audio.Visible = True 'Don't reserve for browser


                gbox_AutoClose.Visible = True
                gbox_Layer.Visible = True
                gbox_TransitionIN.Visible = True
                gbox_CloseMethod.Visible = True 'Reserved for Video
                gbox_ResizeOptions.Visible = True

            Case ucMediaBtn.SRCTypes.Template
                gbox_Loop.Visible = False 'disable looping
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = True
                gbox_TransitionIN.Visible = True
                gbox_CloseMethod.Visible = False 'Reserved for Video 
                gbox_ResizeOptions.Visible = False

            Case ucMediaBtn.SRCTypes.Remote
                gbox_Loop.Visible = False 'disable looping
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = False
                gbox_TransitionIN.Visible = False
                gbox_CloseMethod.Visible = False 'Reserved for Video 
                gbox_ResizeOptions.Visible = False
            Case Else
                gbox_Loop.Visible = False
                gbox_Audio.Visible = False
                gbox_AutoClose.Visible = False
                gbox_Layer.Visible = False
                gbox_TransitionIN.Visible = False
                gbox_CloseMethod.Visible = False
                gbox_ResizeOptions.Visible = False
                myGbx_Properties.Visible = False

        End Select


    End Sub


    ''' <summary>
    ''' Deep-copies the page button at iSelectedBtn by serializing it to JSON and deserializing the
    ''' text into tmpMdaBtn. If serialization reports failure, tmpMdaBtn stays Nothing, and the
    ''' methods that check it then skip their work. iSelectedBtn must hold the button's index before
    ''' MatchToButton runs.
    ''' </summary>
    Private Sub CreateTempButtonFromButtonPage()


        ' We edit a copy of our selected button, so Cancel leaves it as it was. OK puts the copy in
        ' its place on the page (glob_ButtonAvailable in Update_PublicClasses).

        Dim sJSON As String = ""
        If glob_JSON_SerializeObject(glob_ButtonPage.MediaButtons(iSelectedBtn), sJSON) Then glob_JSON_DeserializeObject(sJSON, tmpMdaBtn)


    End Sub


    ''' <summary>
    ''' Pushes every option of tmpMdaBtn into the controls and recolours each radio pair: light
    ''' yellow border on the checked button, black on the others. It does nothing when the copy is
    ''' Nothing. Group visibility is not consulted, so hidden controls are filled too. It runs after
    ''' the copy is made and again after either defaults button rewrites it.
    ''' </summary>
    Private Sub MatchDialogUIToButtonProperties()
        Dim pMda As clsMediaButton
        If tmpMdaBtn IsNot Nothing Then
            pMda = tmpMdaBtn


            rbtn_LoopTrue.Checked = pMda.LoopMedia
            If rbtn_LoopTrue.Checked Then
                rbtn_LoopTrue.FlatAppearance.BorderColor = Color.LightYellow
            Else
                rbtn_LoopTrue.FlatAppearance.BorderColor = Color.Black
            End If

            rbtn_LoopFalse.Checked = Not pMda.LoopMedia
            If rbtn_LoopFalse.Checked Then
                rbtn_LoopFalse.FlatAppearance.BorderColor = Color.LightYellow
            Else
                rbtn_LoopFalse.FlatAppearance.BorderColor = Color.Black
            End If
            Dim index As Integer = -1
            ' FindString matches the first item that begins with the stored name, ignoring case. A
            ' name that matches no item leaves the current selection.
            index = cbx_Transitions.FindString(pMda.TransitionName)
            If index >= 0 Then cbx_Transitions.SelectedIndex = index

            index = -1
            index = cbx_EasingCurves.FindString(pMda.TransitionCurve)
            If index >= 0 Then cbx_EasingCurves.SelectedIndex = index
            ' The duration is shown as text, and Update_PublicClasses reads it back through
            ' IsNumeric and CDbl.
            txtDuration.Text = pMda.TransitionDuration.ToString


            ' An unknown ResizeMethod leaves all three buttons unchecked. Update_PublicClasses
            ' then keeps the copy's existing value, because it changes the method only when one of
            ' the buttons is checked.
            Select Case pMda.ResizeMethod
                Case _ResizeOptions._Stretch
                    rbtn_stretch.Checked = True
                    rbtn_AutoZoom.Checked = False
                    rbtn_ZoomCrop.Checked = False
                Case _ResizeOptions._AutoZoom
                    rbtn_stretch.Checked = False
                    rbtn_AutoZoom.Checked = True
                    rbtn_ZoomCrop.Checked = False
                Case _ResizeOptions._ZoomAndCrop
                    rbtn_stretch.Checked = False
                    rbtn_AutoZoom.Checked = False
                    rbtn_ZoomCrop.Checked = True
                Case Else
                    rbtn_stretch.Checked = False
                    rbtn_AutoZoom.Checked = False
                    rbtn_ZoomCrop.Checked = False
            End Select
            If rbtn_stretch.Checked Then
                rbtn_stretch.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
                rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
            ElseIf rbtn_AutoZoom.Checked Then
                rbtn_AutoZoom.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_stretch.FlatAppearance.BorderColor = Color.Black
                rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
            ElseIf rbtn_ZoomCrop.Checked Then
                rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
                rbtn_stretch.FlatAppearance.BorderColor = Color.Black
            End If
            ' The enum value is used as the combo index, and Update_PublicClasses casts the index
            ' back. An index outside the item list makes SelectedIndex throw
            ' ArgumentOutOfRangeException.
            Me.cbx_StopMethods.SelectedIndex = CType(pMda.ClipStopMethod, Integer)


            Dim pFI As FileInfo
            Dim iIndex As Integer

            ' The caption becomes " - " followed by the source file name. An empty or invalid
            ' SRC_Path makes FileInfo throw before the caption is cleared, so the empty catch
            ' leaves the caption unchanged.
            Try
                pFI = New FileInfo(pMda.SRC_Path)
                MyBase.Text = ""
                If pFI IsNot Nothing Then
                    MyBase.Text = MyBase.Text & " - " & pFI.Name
                End If
            Catch ex As Exception

            End Try


            rbtn_BackgroundTrue.Checked = pMda.ShowOnBackgroundLayer
            rbtn_BackgroundFalse.Checked = Not pMda.ShowOnBackgroundLayer
            If rbtn_BackgroundTrue.Checked Then
                rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.Black
            Else
                rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.Black

            End If

            rbtn_RenderAudioTRUE.Checked = pMda.RenderAudio
            rbtn_RenderAudioFALSE.Checked = Not pMda.RenderAudio
            If rbtn_RenderAudioTRUE.Checked Then
                rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.Black
            Else
                rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.Black

            End If

            rbtn_AutoCloseTRUE.Checked = pMda.AutoCloseAtEnd
            rbtn_AutoCloseFALSE.Checked = Not pMda.AutoCloseAtEnd
            If rbtn_AutoCloseTRUE.Checked Then
                rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.Black
            Else
                rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.LightYellow

                rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.Black

            End If


            ' The hotkey list is rebuilt on every call: NONE, then 0-9 (codes 48-57) and A-Z
            ' (codes 65-90), 37 items in all. Update_PublicClasses accepts only these same ranges.
            cbox_HotKeyValue.Items.Clear()
            cbox_HotKeyValue.Items.Add("NONE")
            For iIndex = 48 To 57
                cbox_HotKeyValue.Items.Add(Chr(iIndex))
            Next

            For iIndex = 65 To 90
                cbox_HotKeyValue.Items.Add(Chr(iIndex))
            Next
            ' An empty hotkey is set to NONE on the copy itself, so that the NONE item is found
            ' and selected.
            If pMda.HotKeyChar = "" Then pMda.HotKeyChar = "NONE"
            index = -1
            ' FindStringExact matches a whole item and ignores case. It returns -1 when no item
            ' matches, and -1 leaves the current selection.
            index = cbox_HotKeyValue.FindStringExact(pMda.HotKeyChar.Trim.ToUpper)
            If index >= 0 Then cbox_HotKeyValue.SelectedIndex = index


            ' A negative swatch index, or one at or past the end of iColorSwatches, leaves the
            ' label colour as it was. Swatches are stored as ARGB integers.
            If pMda.UserSelectedColorSwatch >= 0 Then

                If glob_ProgramSettings.iColorSwatches IsNot Nothing Then
                    If glob_ProgramSettings.iColorSwatches.Length > pMda.UserSelectedColorSwatch Then
                        lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(pMda.UserSelectedColorSwatch))

                    End If
                End If

            End If
            'Do that to redraw only the dialog box
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Public set-up call. The order of steps matters: the combo items must exist before the
    ''' button's transition names can be found in them, and the copy must exist before the controls
    ''' are filled from it. With SelectedType set to None nothing loads, and tmpMdaBtn stays
    ''' Nothing.
    ''' </summary>
    Public Sub MatchToButton()

        If SelectedType = ucMediaBtn.SRCTypes.None Then
            'This should never happen
        Else

            LoadTransitions()
            SetUIBasedOnButtonType()
            CreateTempButtonFromButtonPage()
            MatchDialogUIToButtonProperties()
        End If

    End Sub


    ''' <summary>
    ''' Writes every control value into tmpMdaBtn, visible or not, then passes the copy to
    ''' glob_ButtonAvailable and refreshes the current tab of frmUI. Nothing happens when the copy
    ''' is Nothing.
    ''' </summary>
    Private Sub Update_PublicClasses()


        If tmpMdaBtn IsNot Nothing Then

            With tmpMdaBtn
                .LoopMedia = Me.rbtn_LoopTrue.Checked
                .ShowOnBackgroundLayer = Me.rbtn_BackgroundTrue.Checked
                .RenderAudio = Me.rbtn_RenderAudioTRUE.Checked
                .AutoCloseAtEnd = Me.rbtn_AutoCloseTRUE.Checked

                .ClipStopMethod = CType(Me.cbx_StopMethods.SelectedIndex, clsMediaButton.StopClipMethod)
                ' Update from UI controls
                Dim bFound As Boolean

                bFound = False
                ' A transition name is kept only if it equals an entry of glob_Transitions,
                ' ignoring case and outer spaces. Text that matches no entry is cleared to an
                ' empty string. The kept name is stored trimmed as typed, not as the list spells
                ' it.
                For Each transition In glob_Transitions
                    If transition.Trim.ToUpper = Me.cbx_Transitions.Text.Trim.ToUpper Then

                        bFound = True
                        Exit For
                    End If
                Next
                If bFound = True Then
                    .TransitionName = Me.cbx_Transitions.Text.Trim
                Else
                    .TransitionName = ""
                End If
                bFound = False
                For Each transition In glob_EaseinCurves
                    If transition.Trim.ToUpper = Me.cbx_EasingCurves.Text.Trim.ToUpper Then
                        bFound = True
                        Exit For

                    End If
                Next
                If bFound = True Then
                    .TransitionCurve = Me.cbx_EasingCurves.Text.Trim
                Else
                    .TransitionCurve = ""
                End If

                ' For example, "2" stores 2.0, while "fast" or an empty box stores 0.5.
                If IsNumeric(Me.txtDuration.Text) Then
                    .TransitionDuration = CDbl(Me.txtDuration.Text)
                Else
                    .TransitionDuration = 0.5
                End If

                If rbtn_stretch.Checked Then
                    .ResizeMethod = _ResizeOptions._Stretch
                ElseIf rbtn_ZoomCrop.Checked Then
                    .ResizeMethod = _ResizeOptions._ZoomAndCrop
                ElseIf rbtn_AutoZoom.Checked Then
                    .ResizeMethod = _ResizeOptions._AutoZoom
                End If


                ' With no item selected, the copy keeps its current hotkey.
                If Me.cbox_HotKeyValue.SelectedIndex > -1 Then

                    If Me.cbox_HotKeyValue.Items(Me.cbox_HotKeyValue.SelectedIndex).ToString.Trim.ToUpper = "NONE" Then
                        .HotKeyChar = "NONE"
                    Else
                        ' Only the first character of the item is used, and it must be 0-9 or A-Z;
                        ' otherwise the hotkey is left unchanged. For example, item "7" has code
                        ' 55 and passes.
                        Dim sNewHotKey As String = Me.cbox_HotKeyValue.Items(Me.cbox_HotKeyValue.SelectedIndex).ToString.Trim.ToUpper.Substring(0, 1)
                        Dim bKeyOK As Boolean = False
                        If Asc(sNewHotKey) >= 48 And Asc(sNewHotKey) <= 57 Then
                            bKeyOK = True
                        End If
                        If Asc(sNewHotKey) >= 65 And Asc(sNewHotKey) <= 90 Then
                            bKeyOK = True
                        End If

                        If bKeyOK Then


                            ' glob_HotKey_ClearConfict gets the copy and the new key before the
                            ' copy takes that key.
                            If iSelectedBtn <> -255 Then
                                'New Btns don't need to be checked.
                                'Existing buyttons... check for conflicts.
                                glob_HotKey_ClearConfict(tmpMdaBtn, sNewHotKey)
                            End If
                            .HotKeyChar = sNewHotKey.Trim.ToUpper
                        End If
                    End If

                End If

            End With

            ' The copy is handed on only after all its fields are set, so the refreshed tab shows
            ' the final values.
            glob_ButtonAvailable(tmpMdaBtn, True)

            My.Forms.frmUI.RefreshCurrentTabOnly()

        End If



    End Sub

#End Region


    ''' <summary>
    ''' Selecting the NONE item makes Update_PublicClasses store NONE when OK is pressed. Until then
    ''' the copy is unchanged.
    ''' </summary>
    Private Sub btnClearHotKey_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearHotKey.Click
        Me.cbox_HotKeyValue.SelectedItem = "NONE"
    End Sub

    ''' <summary>
    ''' Opens the swatch picker. On OK or Yes with a non-negative index, the label shows that swatch
    ''' if it exists, and the copy records the index. The index is stored whenever iColorSwatches is
    ''' not Nothing; the length check guards only the label colour.
    ''' </summary>
    Private Sub lblSelectedColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUserSelectedColor.Click

        Using dia As New diaColorSwatches
            Dim dr As DialogResult
            dr = dia.ShowDialog(Me)

            If dr = Windows.Forms.DialogResult.OK Or dr = Windows.Forms.DialogResult.Yes Then
                If dia.SelectedColorIndex >= 0 Then
                    If glob_ProgramSettings.iColorSwatches IsNot Nothing Then
                        If glob_ProgramSettings.iColorSwatches.Length > dia.SelectedColorIndex Then
                            lblUserSelectedColor.BackColor = Color.FromArgb(glob_ProgramSettings.iColorSwatches(dia.SelectedColorIndex))

                        End If
                        If tmpMdaBtn IsNot Nothing Then tmpMdaBtn.UserSelectedColorSwatch = dia.SelectedColorIndex
                    End If
                End If
            End If

            dia.Close()
            dia.Dispose()

        End Using

    End Sub

    ''' <summary>
    ''' One handler serves all three resize buttons, so the highlight follows whichever is checked,
    ''' using the same colours MatchDialogUIToButtonProperties sets at load. If none is checked, no
    ''' border changes.
    ''' </summary>
    Private Sub rbtn_stretch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_stretch.CheckedChanged, rbtn_ZoomCrop.CheckedChanged, rbtn_AutoZoom.CheckedChanged
        If rbtn_stretch.Checked Then
            rbtn_stretch.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
            rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
        ElseIf rbtn_ZoomCrop.Checked Then
            rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_stretch.FlatAppearance.BorderColor = Color.Black

            rbtn_AutoZoom.FlatAppearance.BorderColor = Color.Black
        ElseIf rbtn_AutoZoom.Checked Then
            rbtn_AutoZoom.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_stretch.FlatAppearance.BorderColor = Color.Black
            rbtn_ZoomCrop.FlatAppearance.BorderColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Fires for both buttons of the pair, the one losing the check and the one gaining it. Both
    ''' borders are worked out from the True button alone.
    ''' </summary>
    Private Sub rbtn_BackgroundTrue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_BackgroundFalse.CheckedChanged, rbtn_BackgroundTrue.CheckedChanged
        If rbtn_BackgroundTrue.Checked Then
            rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_BackgroundTrue.FlatAppearance.BorderColor = Color.Black
            rbtn_BackgroundFalse.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' The loop pair is recoloured the same way, from rbtn_LoopTrue's state whichever button raised
    ''' the event.
    ''' </summary>
    Private Sub rbtn_LoopTrue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_LoopFalse.CheckedChanged, rbtn_LoopTrue.CheckedChanged
        If rbtn_LoopTrue.Checked Then
            rbtn_LoopTrue.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_LoopFalse.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_LoopTrue.FlatAppearance.BorderColor = Color.Black
            rbtn_LoopFalse.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' Keeps the audio pair's highlight in step with the check that Update_PublicClasses later
    ''' reads into RenderAudio.
    ''' </summary>
    Private Sub rbtn_RenderAudioTRUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_RenderAudioFALSE.CheckedChanged, rbtn_RenderAudioTRUE.CheckedChanged
        If rbtn_RenderAudioTRUE.Checked Then
            rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_RenderAudioTRUE.FlatAppearance.BorderColor = Color.Black
            rbtn_RenderAudioFALSE.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

    ''' <summary>
    ''' Keeps the auto-close pair's highlight in step with the check that Update_PublicClasses reads
    ''' into AutoCloseAtEnd.
    ''' </summary>
    Private Sub rbtn_AutoCloseTRUE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn_AutoCloseFALSE.CheckedChanged, rbtn_AutoCloseTRUE.CheckedChanged
        If rbtn_AutoCloseTRUE.Checked Then
            rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.LightYellow
            rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.Black
        Else
            rbtn_AutoCloseTRUE.FlatAppearance.BorderColor = Color.Black
            rbtn_AutoCloseFALSE.FlatAppearance.BorderColor = Color.LightYellow
        End If
    End Sub

End Class
