' Handles menu clicks and data-source events for the main window. It applies day, night or black
' brightness to each sign through mvp, and opens modal dialogs tied to the selected media button.
' When a data source reports new data, it redraws the FG and BG overlays of the play controls that
' show that data. Data events from the four external sources play each button of glob_ButtonPage
' whose matching subscription names the event, queued onto the UI thread. Applying a profile
' records the mode used and saves the settings, so a cancelled edit can bring back the last mode.
' A per-second check keeps the second-screen state in a field and only acts when that state
' changes.
Imports System.ComponentModel
Imports System.IO

' Handlers and members of frmUI that the built pieces call or declare controls for. The first
' part (brightness profiles to UcExternalData2_DataEvent) stands as in 007_IxmeVik/src/frmUI.15.vb.
Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    Private Sub tsApplyDaytimeProfile_Click(sender As Object, e As EventArgs) Handles tsApplyDaytimeProfile.Click
        SetBrightness_DayTime()
    End Sub
    ''' <summary>
    ''' Walks the profile entries by index, so entry z drives sign z. Each sign gets a fade to its
    ''' day brightness over 4.0 (in mvp's units) and then a color mask from its day color
    ''' correction.
    ''' </summary>
    Private Sub SetBrightness_DayTime()
        Dim bError As Boolean = False

        If (glob_BrightnessColorsettings IsNot Nothing) = True Then
            If glob_BrightnessColorsettings.clsBC IsNot Nothing Then
                If glob_BrightnessColorsettings.clsBC.Length > 0 Then

                    For z As Integer = 0 To glob_BrightnessColorsettings.clsBC.Length - 1
                        Dim sBrightness As Single
                        ' Turns a percentage into the fraction mvp expects: 80 gives 0.8, and 100
                        ' gives full brightness 1.0.
                        sBrightness = glob_BrightnessColorsettings.clsBC(z).sDayBrightnessPercentage / 100

                        mvp.fadeSignBrightness(z, sBrightness, 4.0)

                        Dim clrToApply As Color

                        ' The packed ARGB Integer is split into channels. Only R, G and B are
                        ' passed on, and the mask's alpha is always 255 whatever alpha was stored.
                        clrToApply = System.Drawing.Color.FromArgb(glob_BrightnessColorsettings.clsBC(z).clrDayColorCorrection_ARGB)

                        mvp.setSignColorMask(z, clrToApply.R, clrToApply.G, clrToApply.B, 255)
                    Next

                    ' Recording the mode before saving is what lets EditBrightnessProfile restore
                    ' the last-used profile after a cancelled edit.
                    glob_BrightnessColorsettings.DaytimeModeLastUsed = True
                    glob_SaveBrightnessColorSettings()

                Else
                    bError = True
                End If
            Else
                bError = True
            End If
        Else
            bError = True
        End If

        ' With no settings, no entries or an empty entry array, every display in Displays fades to
        ' full brightness 1.0 instead. Color masks are left as they were and nothing is saved.
        If bError Then
            If Displays IsNot Nothing Then
                If Displays.Length > 0 Then
                    For z As Integer = 0 To Displays.Length - 1
                        mvp.fadeSignBrightness(z, 1.0, 4.0)
                    Next
                End If
            End If
        End If

    End Sub

    Private Sub tsApplyNighttimeProfile_Click(sender As Object, e As EventArgs) Handles tsApplyNighttimeProfile.Click
        SetBrightness_NightTime()
    End Sub
    ''' <summary>
    ''' Mirrors SetBrightness_DayTime but reads the night percentage and night color, and stores
    ''' night as the last mode by setting DaytimeModeLastUsed to False.
    ''' </summary>
    Private Sub SetBrightness_NightTime()
        Dim bError As Boolean = False

        If (glob_BrightnessColorsettings IsNot Nothing) = True Then

            If glob_BrightnessColorsettings.clsBC IsNot Nothing Then
                If glob_BrightnessColorsettings.clsBC.Length > 0 Then

                    For z As Integer = 0 To glob_BrightnessColorsettings.clsBC.Length - 1
                        Dim sBrightness As Single

                        sBrightness = glob_BrightnessColorsettings.clsBC(z).sNightBrightnessPercentage / 100

                        mvp.fadeSignBrightness(z, sBrightness, 4.0)

                        Dim clrToApply As Color
                        clrToApply = System.Drawing.Color.FromArgb(glob_BrightnessColorsettings.clsBC(z).clrNightColorCorrection_ARGB)
                        mvp.setSignColorMask(z, clrToApply.R, clrToApply.G, clrToApply.B, 255)

                    Next

                    glob_BrightnessColorsettings.DaytimeModeLastUsed = False
                    glob_SaveBrightnessColorSettings()

                Else
                    bError = True
                End If
            Else
                bError = True
            End If
        Else
            bError = True
        End If

        If bError Then
            If Displays IsNot Nothing Then
                If Displays.Length > 0 Then
                    For z As Integer = 0 To Displays.Length - 1
                        mvp.fadeSignBrightness(z, 1.0, 4.0)
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub tsSetToBlack_Click(sender As Object, e As EventArgs) Handles tsSetToBlack.Click
        SetBrightness_Black()
    End Sub
    ''' <summary>
    ''' Unlike the profiles, this loops over Displays rather than profile entries, sets no color
    ''' mask and saves nothing, so the last used mode is kept.
    ''' </summary>
    Private Sub SetBrightness_Black()

        If Displays IsNot Nothing Then
            For z As Integer = 0 To Displays.Length - 1
                Dim sBrightness As Single

                sBrightness = 0.0
                mvp.fadeSignBrightness(z, sBrightness, 4.0)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens the external-command dialog modally for the button in iSelectedButtonTagNumber. The
    ''' Using block disposes the form once ShowDialog returns.
    ''' </summary>
    Private Sub NetworkCommandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateExt_NetworkCommand.Click
        If Me Is Nothing Or Me.IsDisposed = True Then : Exit Sub : End If
        Using fNew As New frmCreateExternalCMD
            fNew._uiMediaBtnIndex = iSelectedButtonTagNumber
            fNew.ShowDialog(Me)
            fNew.Close()
            fNew.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Same pattern as the network-command dialog, but the dialog creates a process-start command
    ''' for the selected button.
    ''' </summary>
    Private Sub StartExternalProcessToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsCreateExt_Process.Click
        If Me Is Nothing Or Me.IsDisposed = True Then : Exit Sub : End If
        Using fNew As New diaStartProcess
            fNew._uiMediaBtnIndex = iSelectedButtonTagNumber
            fNew.ShowDialog(Me)
            fNew.Close()
            fNew.Dispose()
        End Using
    End Sub

    Private Sub tsCreateExternalCommand_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Skipped when iSelectedButtonTagNumber is -1 or lower. Otherwise the subscribe dialog gets
    ''' that index and runs modally.
    ''' </summary>
    Private Sub tsAddSubscription_Click(sender As Object, e As EventArgs) Handles tsAddSubscription.Click
        If iSelectedButtonTagNumber > -1 Then
            Using fNew As New diaRTDSubscribe
                fNew.iSelectedBtn = iSelectedButtonTagNumber
                fNew.ShowDialog(Me)
                fNew.Close()
                fNew.Dispose()
            End Using
        End If
    End Sub

    Private Sub tsmOpenWebInterface_Click(sender As Object, e As EventArgs) Handles tsmOpenWebInterface.Click
        Process.Start("http://localhost") 'open desktop browser to host webpage
    End Sub

    ''' <summary>
    ''' Asks for Yes/No confirmation. On Yes, it opens a page in the default browser with the
    ''' product version, lowercased and trimmed, as the v query value.
    ''' </summary>
    Private Sub tsmPublish_Click(sender As Object, e As EventArgs) Handles tsmPublish.Click
        Dim msgResult As MsgBoxResult

        msgResult = MsgBox("are you sure?", vbYesNo, "Release?")
        If msgResult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            Dim str As String = ""
            ' If reading the version throws, the handler returns silently. An empty version string
            ' also opens nothing.
            Try
                str = Application.ProductVersion.ToString.ToLower.Trim
            Catch ex As Exception
                Exit Sub
            End Try

            If str <> "" Then
                Process.Start("http://version.example/publish.php?v=" & str) 'build page on server
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised when watched registry values change. For each play control, a layer holding
    ''' WebVariable elements is redrawn, but a layer already being drawn is skipped rather than
    ''' queued.
    ''' </summary>
    Private Sub UcRegKeyWatcher1_Registry_Data_Ready() Handles UcRegKeyWatcher1.Registry_Data_Ready
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then
            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.WebVariable) = True Then
                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.WebVariable) = True Then
                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same test as the registry handler but for SystemDateTime elements, so overlays that show the
    ''' clock refresh on each date/time event.
    ''' </summary>
    Private Sub UcRegKeyWatcher1_DateTime_Data_Ready() Handles UcRegKeyWatcher1.DateTime_Data_Ready
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then

            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.SystemDateTime) = True Then
                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.SystemDateTime) = True Then
                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Source 1 maps to RTD1 elements. RedrawOverlaysShowing does the per-control, per-layer check.
    ''' </summary>
    Private Sub UcExternalData1_Data_Ready() Handles UcExternalData1.External_Data_Ready
        RedrawOverlaysShowing(clsGFXElement.ObjTypes.RTD1)
    End Sub

    Private Sub UcExternalData2_External_Data_Ready() Handles UcExternalData2.External_Data_Ready
        RedrawOverlaysShowing(clsGFXElement.ObjTypes.RTD2)
    End Sub


    ''' <summary>
    ''' Headshot elements are redrawn on events from both stat sources.
    ''' </summary>
    Private Sub UcStatCrew1_ReadyForReading() Handles UcStatCrew1.ReadyForReading
        ' Example: a home-headshot layer is redrawn when either stat source fires, while a
        ' StatCrewObj2 layer is redrawn only when the second one does.
        RedrawOverlaysShowing(clsGFXElement.ObjTypes.StatCrewObj, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest, clsGFXElement.ObjTypes.StatCrew_Headshot_Home)
    End Sub

    Private Sub UcStatCrew2_ReadyForReading() Handles UcStatCrew2.ReadyForReading
        RedrawOverlaysShowing(clsGFXElement.ObjTypes.StatCrewObj2, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest, clsGFXElement.ObjTypes.StatCrew_Headshot_Home)
    End Sub

    ''' <summary>
    ''' The selector picks which of a button's subscription strings is compared with EventDesc.
    ''' Source 1 uses RTD1_Subscription.
    ''' </summary>
    Private Sub UcExternalData1_DataEvent(ByVal EventDesc As String) Handles UcExternalData1.External_DataEvent
        PlayButtonsSubscribedTo(EventDesc, Function(b) b.RTD1_Subscription)
    End Sub
    Private Sub UcExternalData2_DataEvent(ByVal EventDesc As String) Handles UcExternalData2.External_DataEvent
        PlayButtonsSubscribedTo(EventDesc, Function(b) b.RTD2_Subscription)
    End Sub

    ''' <summary>
    ''' Same rule as the first two sources, for layers bound to the third external data source.
    ''' </summary>
    Private Sub UcExternalData3_External_Data_Ready() Handles UcExternalData3.External_Data_Ready
        RedrawOverlaysShowing(clsGFXElement.ObjTypes.RTD3)
    End Sub

    ''' <summary>
    ''' Same rule, for layers bound to the fourth external data source.
    ''' </summary>
    Private Sub UcExternalData4_External_Data_Ready() Handles UcExternalData4.External_Data_Ready
        RedrawOverlaysShowing(clsGFXElement.ObjTypes.RTD4)
    End Sub

    ''' <summary>
    ''' Same matching as the first source, but against each button's RTD3 subscription.
    ''' </summary>
    Private Sub UcExternalData3_DataEvent(ByVal EventDesc As String) Handles UcExternalData3.External_DataEvent
        PlayButtonsSubscribedTo(EventDesc, Function(b) b.RTD3_Subscription)
    End Sub

    ''' <summary>
    ''' Same matching as the first source, but against each button's RTD4 subscription.
    ''' </summary>
    Private Sub UcExternalData4_DataEvent(ByVal EventDesc As String) Handles UcExternalData4.External_DataEvent
        PlayButtonsSubscribedTo(EventDesc, Function(b) b.RTD4_Subscription)
    End Sub

    ''' <summary>
    ''' True opens the dialog on the daytime profile, and EditBrightnessProfile applies daytime
    ''' after an OK.
    ''' </summary>
    Private Sub tsEditDaytimeProfile_Click(sender As Object, e As EventArgs) Handles tsEditDaytimeProfile.Click
        EditBrightnessProfile(True)
    End Sub

    Private Sub tsEditNighttimeProfile_Click(sender As Object, e As EventArgs) Handles tsEditNighttimeProfile.Click
        EditBrightnessProfile(False)
    End Sub

    ''' <summary>
    ''' The dialog changes the profile and the signs while it is open. OK keeps the edited profile
    ''' and applies it; any other close reads the saved profiles back and applies the one last used.
    ''' </summary>
    Private Sub EditBrightnessProfile(ByVal bDayTime As Boolean)
        ' The result is kept outside the Using block because the form is disposed before it is
        ' acted on.
        If Me Is Nothing Or Me.IsDisposed = True Then : Exit Sub : End If
        Dim result As DialogResult = DialogResult.None
        Using fNew As New diaBrightnessColor
            fNew.bDayTimeMode = bDayTime
            result = fNew.ShowDialog(Me)
            fNew.Close()
            fNew.Dispose()
        End Using

        If result <> DialogResult.OK Then
            glob_ReadBrightnessColorSettings()
            ' After a cancel, the saved last-used mode replaces the requested one. If no settings
            ' load, it becomes False, so the night path runs, finds no settings and fades all
            ' displays to full brightness.
            bDayTime = glob_BrightnessColorsettings IsNot Nothing AndAlso glob_BrightnessColorsettings.DaytimeModeLastUsed
        End If

        If bDayTime Then
            SetBrightness_DayTime()
        Else
            SetBrightness_NightTime()
        End If
    End Sub

    ''' <summary>
    ''' Shows the hotkey list modally and disposes it on close.
    ''' </summary>
    Private Sub tsHotKeysViewer_Click(sender As Object, e As EventArgs) Handles tsHotKeysViewer.Click
        If Me Is Nothing Or Me.IsDisposed = True Then : Exit Sub : End If
        Using fNew As New frmHotKeys
            fNew.ShowDialog(Me)
            fNew.Close()
            fNew.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' True selects the home player and False the visitor. Both menu items go through the first
    ''' stat source only.
    ''' </summary>
    Private Sub SelectActiveHomePlayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectActiveHomePlayerToolStripMenuItem.Click
        UcStatCrew1.ShowSelectedPlayer(True)
    End Sub

    Private Sub SelectActiveVisitorPlayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectActiveVisitorPlayerToolStripMenuItem.Click
        UcStatCrew1.ShowSelectedPlayer(False)
    End Sub

    ''' <summary>
    ''' Flips the setting, saves it and shows or hides the icons on every media button of the ten
    ''' pages.
    ''' </summary>
    Private Sub ShowHideClipPropertyIconsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowHideClipPropertyIconsToolStripMenuItem.Click
        glob_ProgramSettings.ShowClipPropertyIcons = Not glob_ProgramSettings.ShowClipPropertyIcons
        SaveGlobProgramSettings()

        For ip As Integer = 1 To 10
            ' Pages are looked up by name, Panel1 to Panel10, among the form's direct controls,
            ' and a name that is not found gives Nothing and is skipped. Only direct children of
            ' type ucMediaBtn are changed.
            Dim panel As Panel = Me.Controls.Item("Panel" & ip.ToString)
            If panel Is Nothing Then Continue For
            For Each c As Control In panel.Controls
                If TypeOf c Is ucMediaBtn Then
                    DirectCast(c, ucMediaBtn).ShowPropertyIcons = glob_ProgramSettings.ShowClipPropertyIcons
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Redraws only the button page of the checked tab. The tab's Tag holds its page number, so
    ''' rbtnTab3 (Tag "3") redraws Panel3.
    ''' </summary>
    Public Sub RefreshCurrentTabOnly()
        For Each ctrl As Control In gboxTabSelect.Controls
            ' Stops at the first checked radio button that has a Tag. If none is checked, nothing
            ' is redrawn.
            If TypeOf ctrl Is RadioButton AndAlso DirectCast(ctrl, RadioButton).Checked AndAlso ctrl.Tag IsNot Nothing Then
                Refresh_PanelByName("Panel" & ctrl.Tag.ToString)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' True while any play control is drawing its FG or BG overlay.
    ''' </summary>
    Public ReadOnly Property IsDrawingBusy As Boolean
        Get
            ' A missing array counts as not busy, and Nothing entries are passed over rather than
            ' tested.
            If ucPlayCntrl Is Nothing Then Return False
            For Each pc As uc_PlayCntrl_2 In ucPlayCntrl
                If pc IsNot Nothing AndAlso (pc.bBusyDrawingFG Or pc.bBusyDrawingBG) Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Starts True, so if the program launches with one screen and GFX in use, the first check sees
    ''' a change and hides the window.
    ''' </summary>
    Private b2ndMonitorConnected As Boolean = True
    ''' <summary>
    ''' Runs every second. Only when a layout renders to the GFX output and the second monitor comes
    ''' or goes: a lost monitor hides the GFX program window, a monitor that comes back shows it
    ''' again at its calculated place and size.
    ''' </summary>
    Private Sub Handle2ndMonitorLoss()
        ' Returning here leaves b2ndMonitorConnected unchanged, so a screen change that happened
        ' while GFX was unused is acted on once a layout uses GFX again.
        If IsOutputUsedInLayout("GFX") = False Then Return
        ' Connected only means more than one screen is attached. Which screen the window lands on
        ' is left to SetDVIFormSize.
        Dim bConnected As Boolean = Screen.AllScreens.Length > 1
        If bConnected = b2ndMonitorConnected Then Return
        b2ndMonitorConnected = bConnected

        If bConnected Then
            LOG.AddMSG("2nd Monitor connected again. Showing GFX program window.")
            _DVI_Form.Show()
            SetDVIFormSize()
        Else
            LOG.AddMSG("2nd Monitor was lost. Hiding GFX program window.", True)
            _DVI_Form.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Redraws each play control's overlay (FG, BG) that shows any of the given data sources, unless
    ''' it is drawing that overlay already.
    ''' </summary>
    Private Sub RedrawOverlaysShowing(ByVal ParamArray eSources() As clsGFXElement.ObjTypes)
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then

            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    ' Any stops at the first listed type found in the layer, so each layer is
                    ' drawn at most once per event, however many of the given sources it holds.
                    If eSources.Any(Function(t) ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, t)) Then
                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If eSources.Any(Function(t) ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, t)) Then
                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Plays, through the preview path, each button whose subscription (to one data source) names
    ''' the event, matched without regard to case or surrounding blanks.
    ''' </summary>
    Private Sub PlayButtonsSubscribedTo(ByVal EventDesc As String, ByVal subscription As Func(Of clsMediaButton, String))
        ' A Nothing or empty EventDesc does nothing. A string of blanks passes this check and,
        ' after trimming, matches only subscriptions that trim to empty.
        If EventDesc IsNot Nothing AndAlso Not (String.IsNullOrEmpty(EventDesc) = True) Then

            If Not (glob_ButtonPage Is Nothing) Then
                If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
                    If glob_ButtonPage.MediaButtons.Length > 0 Then
                        For tmpIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1

                            ' Both sides are trimmed and uppercased before comparing, so " goal "
                            ' matches "GOAL".
                            If subscription(glob_ButtonPage.MediaButtons(tmpIndex)).Trim.ToUpper = EventDesc.Trim.ToUpper Then

                                Dim del As New PassButtonClick2Preview_delegate(AddressOf PassButtonClick2Preview)
                                ' BeginInvoke queues PassButtonClick2Preview with the button index
                                ' on the form's UI thread and returns at once. This handler does
                                ' not wait for playback, and several matching buttons are queued
                                ' in index order.
                                Me.BeginInvoke(del, tmpIndex)

                            End If
                        Next 'For tmpIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    End If 'If glob_ButtonPage.MediaButtons.Length > 0 Then
                End If 'If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
            End If 'If Not (glob_ButtonPage Is Nothing) Then


        End If 'If EventDesc IsNot Nothing AndAlso Not (String.IsNullOrEmpty(EventDesc) = True) Then
    End Sub
End Class
