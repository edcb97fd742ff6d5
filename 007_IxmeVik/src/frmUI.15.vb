' Handles the main form's menu commands and the events raised by its data-source controls. The
' brightness profile commands read per-sign settings from glob_BrightnessColorsettings, push
' brightness fades and color masks to each sign through mvp, and save which profile was applied.
' The data-ready handlers walk the ucPlayCntrl array and redraw only the overlay layers that hold
' variables of the type tied to the source that fired. The data-event handlers match incoming
' names against each media button's subscription and queue a preview click on the UI thread. The
' remaining handlers cover admin unlock, content-folder creation, wheel scrolling of the active
' tab's panel and keeping the form pinned near the top-left corner.
Imports System.ComponentModel
Imports System.IO
Imports MediaFact
Imports MVPlayLib
Imports System.Runtime.InteropServices

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form



#Region "Reference from Designer"
#End Region

    Private Sub tsApplyDaytimeProfile_Click(sender As Object, e As EventArgs) Handles tsApplyDaytimeProfile.Click
        SetBrightness_DayTime()
    End Sub
    ''' <summary>
    ''' Applies the day profile: each entry in clsBC drives the sign with the same index, so entry 0
    ''' sets sign 0, entry 1 sets sign 1, and so on. The percentage is turned into a 0..1 factor, so
    ''' 75 becomes 0.75 and is faded in with a duration of 4.0 passed to mvp. If the settings
    ''' object, its array or its entries are missing, no profile is applied or saved; instead every
    ''' display in Displays is faded back to full brightness (1.0) so the signs are never left dark.
    ''' The color mask is not touched on that fallback path.
    ''' </summary>
    Private Sub SetBrightness_DayTime()
        Dim bError As Boolean = False

        If (glob_BrightnessColorsettings IsNot Nothing) = True Then
            If glob_BrightnessColorsettings.clsBC IsNot Nothing Then
                If glob_BrightnessColorsettings.clsBC.Length > 0 Then

                    For z As Integer = 0 To glob_BrightnessColorsettings.clsBC.Length - 1
                        Dim sBrightness As Single
                        sBrightness = glob_BrightnessColorsettings.clsBC(z).sDayBrightnessPercentage / 100

                        mvp.fadeSignBrightness(z, sBrightness, 4.0)

                        Dim clrToApply As Color

                        ' The stored value is a packed ARGB integer; only its R, G and B parts are
                        ' used, and the alpha is always sent as 255 so the mask is fully opaque
                        ' whatever alpha was saved.
                        clrToApply = System.Drawing.Color.FromArgb(glob_BrightnessColorsettings.clsBC(z).clrDayColorCorrection_ARGB)

                        mvp.setSignColorMask(z, clrToApply.R, clrToApply.G, clrToApply.B, 255)
                    Next

                    ' The mode flag is set and saved only after every sign has been updated, so
                    ' the saved state reflects a profile that was fully sent out.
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
    ''' Same steps as the day profile but reads the night percentage and night color, and records
    ''' that night mode was last used. Example: a night setting of 20 gives a factor of 0.2 for that
    ''' sign. Missing settings lead to the same fallback of fading every display to 1.0 without
    ''' saving anything.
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

                    ' False marks night mode so the saved settings distinguish it from the day
                    ' profile, which stores True.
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
    ''' Fades every display index to zero brightness over the same 4.0 duration used by the
    ''' profiles. It changes neither the color masks nor the saved day/night flag, so a later
    ''' profile command restores the stored levels. An empty Displays array leaves the loop with
    ''' nothing to do.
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
    ''' Opens the external network command dialog for the currently selected button index; the
    ''' dialog is modal, so this handler returns only after it is dismissed.
    ''' </summary>
    Private Sub NetworkCommandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsCreateExt_NetworkCommand.Click
        If Me Is Nothing Or Me.IsDisposed = True Then : Exit Sub : End If
        ' The Using block disposes the dialog on exit as well, so the explicit Close and Dispose
        ' calls inside it only end its life a little earlier.
        Using fNew As New frmCreateExternalCMD
            fNew._uiMediaBtnIndex = iSelectedButtonTagNumber
            fNew.ShowDialog(Me)
            fNew.Close()
            fNew.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Same pattern as the network command handler, but opens the start-process dialog for the
    ''' selected button index.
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
    ''' Only opens the subscription dialog when the selected button index is not negative, so the
    ''' dialog never receives an index below zero.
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

    ''' <summary>
    ''' Opens the local web interface page in the desktop's default browser through the shell.
    ''' </summary>
    Private Sub tsmOpenWebInterface_Click(sender As Object, e As EventArgs) Handles tsmOpenWebInterface.Click
        Process.Start("http://localhost") 'open desktop browser to host webpage
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then opens the server publish page in the browser with the
    ''' application's product version, lowercased and trimmed, appended as the query value.
    ''' </summary>
    Private Sub tsmPublish_Click(sender As Object, e As EventArgs) Handles tsmPublish.Click
        Dim msgResult As MsgBoxResult

        msgResult = MsgBox("are you sure?", vbYesNo, "Release?")
        If msgResult = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            Dim str As String = ""
            ' If reading the version throws, the handler quietly exits; an empty version also
            ' leads to nothing being opened.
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
    ''' Runs when registry data has been refreshed. For each play control it redraws the foreground
    ''' and background overlays separately, and only for a layer that holds WebVariable elements. A
    ''' layer whose busy flag is set is skipped rather than redrawn again, so this refresh is
    ''' dropped for that layer and the next data-ready event has to pick it up.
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
    ''' Same pattern, driven by the date/time tick: only layers containing SystemDateTime elements
    ''' are redrawn, and layers still drawing are skipped.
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
    ''' Redraws only the layers that contain RTD1 elements when the first external data source
    ''' reports new data; busy layers are skipped.
    ''' </summary>
    Private Sub UcExternalData1_Data_Ready() Handles UcExternalData1.External_Data_Ready
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then

            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.RTD1) = True Then
                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.RTD1) = True Then
                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same as the first external source but keyed to RTD2 elements, so each source refreshes only
    ''' the layers that show its own data.
    ''' </summary>
    Private Sub UcExternalData2_External_Data_Ready() Handles UcExternalData2.External_Data_Ready
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then

            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.RTD2) = True Then
                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.RTD2) = True Then
                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Redraws a layer if it holds the first stat source's objects or either headshot type. Because
    ''' the plain Or operator is used, all three HasVariables_ByType checks run even when the first
    ''' one is already True.
    ''' </summary>
    Private Sub UcStatCrew1_ReadyForReading() Handles UcStatCrew1.ReadyForReading
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then

            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.StatCrewObj) = True Or _
                   ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest) = True Or _
                   ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.StatCrew_Headshot_Home) = True Then

                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.StatCrewObj) = True Or _
                   ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest) = True Or _
                   ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.StatCrew_Headshot_Home) = True Then
                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the first stat handler but checks StatCrewObj2. The headshot types are checked by
    ''' both stat handlers, so a layer with headshots is redrawn when either source signals.
    ''' </summary>
    Private Sub UcStatCrew2_ReadyForReading() Handles UcStatCrew2.ReadyForReading
        If ucPlayCntrl IsNot Nothing AndAlso ucPlayCntrl.Length > 0 Then

            For z As Integer = 0 To ucPlayCntrl.Length - 1
                If Not ucPlayCntrl(z).bBusyDrawingFG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.StatCrewObj2) = True Or _
                                   ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest) = True Or _
                               ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.FG, clsGFXElement.ObjTypes.StatCrew_Headshot_Home) = True Then

                        ucPlayCntrl(z).Draw_FGOverlay()
                    End If
                End If
                If Not ucPlayCntrl(z).bBusyDrawingBG Then
                    If ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.StatCrewObj2) = True Or _
                                ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.StatCrew_Headshot_Guest) = True Or _
                        ucPlayCntrl(z).HasVariables_ByType(enumButtonLayer.BG, clsGFXElement.ObjTypes.StatCrew_Headshot_Home) = True Then

                        ucPlayCntrl(z).Draw_BGOverlay()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fires a preview click for every media button whose RTD1 subscription matches the incoming
    ''' event name. The comparison ignores case and surrounding spaces, so an event name of " Goal "
    ''' matches a subscription of "goal". A null or empty name does nothing.
    ''' </summary>
    Private Sub UcExternalData1_DataEvent(ByVal EventDesc As String) Handles UcExternalData1.External_DataEvent
        If EventDesc IsNot Nothing AndAlso Not (String.IsNullOrEmpty(EventDesc) = True) Then

            If Not (glob_ButtonPage Is Nothing) Then
                If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
                    If glob_ButtonPage.MediaButtons.Length > 0 Then
                        For tmpIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1

                            If glob_ButtonPage.MediaButtons(tmpIndex).RTD1_Subscription.Trim.ToUpper = EventDesc.Trim.ToUpper Then

                                ' BeginInvoke queues the click on the form's UI thread and returns
                                ' at once, so the loop keeps scanning; if three buttons match,
                                ' three clicks are queued and run later in index order.
                                Dim del As New PassButtonClick2Preview_delegate(AddressOf PassButtonClick2Preview)
                                Me.BeginInvoke(del, tmpIndex)

                            End If
                        Next 'For tmpIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    End If 'If glob_ButtonPage.MediaButtons.Length > 0 Then
                End If 'If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
            End If 'If Not (glob_ButtonPage Is Nothing) Then


        End If 'If EventDesc IsNot Nothing AndAlso Not (String.IsNullOrEmpty(EventDesc) = True) Then
    End Sub
    ''' <summary>
    ''' Same matching as the first external source, but against each button's RTD2 subscription, so
    ''' the two sources trigger separate sets of buttons.
    ''' </summary>
    Private Sub UcExternalData2_DataEvent(ByVal EventDesc As String) Handles UcExternalData2.External_DataEvent
        If EventDesc IsNot Nothing AndAlso Not (String.IsNullOrEmpty(EventDesc) = True) Then

            If Not (glob_ButtonPage Is Nothing) Then
                If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
                    If glob_ButtonPage.MediaButtons.Length > 0 Then
                        For tmpIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1

                            If glob_ButtonPage.MediaButtons(tmpIndex).RTD2_Subscription.Trim.ToUpper = EventDesc.Trim.ToUpper Then

                                Dim del As New PassButtonClick2Preview_delegate(AddressOf PassButtonClick2Preview)
                                Me.BeginInvoke(del, tmpIndex)

                            End If
                        Next 'For tmpIndex As Integer = 0 To glob_ButtonPage.MediaButtons.Length - 1
                    End If 'If glob_ButtonPage.MediaButtons.Length > 0 Then
                End If 'If Not (glob_ButtonPage.MediaButtons Is Nothing) Then
            End If 'If Not (glob_ButtonPage Is Nothing) Then


        End If 'If EventDesc IsNot Nothing AndAlso Not (String.IsNullOrEmpty(EventDesc) = True) Then
    End Sub

    ''' <summary>
    ''' Only acts while admin features are locked and a stored admin password exists; when already
    ''' unlocked, or when no password is stored, the menu item does nothing and this handler never
    ''' re-locks.
    ''' </summary>
    Private Sub AdminLoginToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles AdminLoginToolStripMenuItem.Click
        If glob_AdminFeaturesLocked = True Then
            If Not (glob_ProgramSettings.AdminPassword.Trim = "") Then
                Dim msgResult As DialogResult = Windows.Forms.DialogResult.None

                Dim tmpPW As String
                tmpPW = ""
                ' The dialog's text box is read after it closes, so the entered text is captured
                ' before disposal.
                Using fNew As New diaMsgBox("To access admin features, enter Admin Password in the box below", "Admin LogIn", True, True, True, True, False, 1)
                    msgResult = fNew.ShowDialog(Me)
                    tmpPW = fNew.txtPassword.Text
                    fNew.Close()
                    fNew.Dispose()
                End Using


                ' Both OK and Yes count as confirming, since the prompt may return either.
                If msgResult = Windows.Forms.DialogResult.OK Or msgResult = Windows.Forms.DialogResult.Yes Then
                    If Not (tmpPW.Trim = "") Then
                        ' The stored password is kept encrypted in the program settings and is
                        ' decrypted here with clsEncrypt before comparing.
                        Dim AESEncry As New clsEncrypt("launchpad")
                        Dim bError As Boolean = False 'determine if error

                        Dim decrypt_PWString As String
                        decrypt_PWString = ""
                        ' A failed decryption is treated as a wrong password: the flag stays
                        ' locked and the failure message is shown.
                        Try
                            decrypt_PWString = AESEncry.DecryptData(glob_ProgramSettings.AdminPassword)
                        Catch ex As Exception
                            bError = True
                        End Try

                        If Not (bError) Then
                            If Not (decrypt_PWString = "") Then
                                ' The entered text is compared without trimming and with case
                                ' sensitivity, so surrounding spaces typed by the user make the
                                ' match fail even though a blank-only entry was already rejected.
                                If decrypt_PWString = tmpPW Then
                                    glob_AdminFeaturesLocked = False
                                End If
                            End If
                        End If
                    End If
                End If

                Dim tmpString As String = ""
                If glob_AdminFeaturesLocked = True Then
                    tmpString = "Admin LogIn Failed"
                Else
                    tmpString = "Admin LogIn Success!"
                End If

                Using fNew As New diaMsgBox(tmpString, "Login", True, False, False, True, False, 1)
                    fNew.ShowDialog(Me)
                    fNew.Dispose()
                End Using

                ' The four admin menu items follow the lock state after every attempt, so a failed
                ' attempt leaves them disabled and a success enables all of them together.
                If glob_AdminFeaturesLocked = True Then
                    SettingsToolStripMenuItem.Enabled = False
                    NewButtonPageToolStripMenuItem.Enabled = False
                    SaveButtonsToolStripMenuItem.Enabled = False
                    SaveButtonPageAsToolStripMenuItem.Enabled = False
                Else
                    SettingsToolStripMenuItem.Enabled = True
                    NewButtonPageToolStripMenuItem.Enabled = True
                    SaveButtonsToolStripMenuItem.Enabled = True
                    SaveButtonPageAsToolStripMenuItem.Enabled = True
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Scrolls the panel of whichever tab radio button is checked; each radio button's Tag (1 to
    ''' 10) selects PanelN. Example: a wheel notch up gives Delta 120; with 3 scroll lines that is
    ''' 120*3/120 = 3, which is positive, so the step of SmallChange+20 is made negative and the
    ''' panel scrolls up. A notch down gives -3 and scrolls down by the same step. The step size
    ''' does not depend on the line count, only its sign does.
    ''' </summary>
    Private Sub frmUI_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' VB's / gives a floating result that is then rounded to Integer, so a small delta of 20
        ' with 3 lines gives 0.5, which rounds to 0 and takes the downward branch.
        Dim iNumberOfScrlLines As Integer = (e.Delta * SystemInformation.MouseWheelScrollLines) / 120
        ' The step is read from Panel1 for every tab, so all panels scroll by Panel1's SmallChange
        ' plus 20 pixels.
        Dim iScrollAmount As Integer = Panel1.VerticalScroll.SmallChange + 20

        If iNumberOfScrlLines > 0 Then 'do a reverse scroll
            iScrollAmount = iScrollAmount * -1
        End If

        For Each c As Control In gboxTabSelect.Controls
            If TypeOf c Is RadioButton Then
                Dim rb As RadioButton = DirectCast(c, RadioButton)

                If rb.Checked = True Then
                    Select Case rb.Tag
                        Case 1
                            ' A scroll that would go above the top is set to 0 instead, so the
                            ' panel stops at its first row rather than receiving a negative value;
                            ' PerformLayout then updates the panel's layout for the new position.
                            If Panel1.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel1.VerticalScroll.Value = Panel1.VerticalScroll.Value + iScrollAmount
                                Panel1.PerformLayout()
                            Else
                                Panel1.VerticalScroll.Value = 0
                                Panel1.PerformLayout()
                            End If
                        Case 2
                            If Panel2.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel2.VerticalScroll.Value = Panel2.VerticalScroll.Value + iScrollAmount
                                Panel2.PerformLayout()
                            Else
                                Panel2.VerticalScroll.Value = 0
                                Panel2.PerformLayout()
                            End If
                        Case 3
                            If Panel3.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel3.VerticalScroll.Value = Panel3.VerticalScroll.Value + iScrollAmount
                                Panel3.PerformLayout()
                            Else
                                Panel3.VerticalScroll.Value = 0
                                Panel3.PerformLayout()
                            End If
                        Case 4
                            If Panel4.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel4.VerticalScroll.Value = Panel4.VerticalScroll.Value + iScrollAmount
                                Panel4.PerformLayout()
                            Else
                                Panel4.VerticalScroll.Value = 0
                                Panel4.PerformLayout()
                            End If
                        Case 5
                            If Panel5.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel5.VerticalScroll.Value = Panel5.VerticalScroll.Value + iScrollAmount
                                Panel5.PerformLayout()
                            Else
                                Panel5.VerticalScroll.Value = 0
                                Panel5.PerformLayout()
                            End If
                        Case 6
                            If Panel6.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel6.VerticalScroll.Value = Panel6.VerticalScroll.Value + iScrollAmount
                                Panel6.PerformLayout()
                            Else
                                Panel6.VerticalScroll.Value = 0
                                Panel6.PerformLayout()
                            End If
                        Case 7
                            If Panel7.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel7.VerticalScroll.Value = Panel7.VerticalScroll.Value + iScrollAmount
                                Panel7.PerformLayout()
                            Else
                                Panel7.VerticalScroll.Value = 0
                                Panel7.PerformLayout()
                            End If
                        Case 8
                            If Panel8.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel8.VerticalScroll.Value = Panel8.VerticalScroll.Value + iScrollAmount
                                Panel8.PerformLayout()
                            Else
                                Panel8.VerticalScroll.Value = 0
                                Panel8.PerformLayout()
                            End If
                        Case 9
                            If Panel9.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel9.VerticalScroll.Value = Panel9.VerticalScroll.Value + iScrollAmount
                                Panel9.PerformLayout()
                            Else
                                Panel9.VerticalScroll.Value = 0
                                Panel9.PerformLayout()
                            End If
                        Case 10
                            If Panel10.VerticalScroll.Value + iScrollAmount >= 0 Then
                                Panel10.VerticalScroll.Value = Panel10.VerticalScroll.Value + iScrollAmount
                                Panel10.PerformLayout()
                            Else
                                Panel10.VerticalScroll.Value = 0
                                Panel10.PerformLayout()
                            End If
                    End Select
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Asks for a folder name and, on OK, builds a new content folder under the fixed content root
    ''' and the system name. It only proceeds when the name and the system name are non-blank and
    ''' the folder does not already exist, so existing content is never overwritten at the top
    ''' level. Any check that fails leaves bTmp False and the handler ends without a message.
    ''' </summary>
    Private Sub CreateNewContentFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateNewContentFolderToolStripMenuItem.Click
        Dim bTmp As Boolean = False
        Dim msgResult As DialogResult = Windows.Forms.DialogResult.None
        Dim tmpNewContentFolder As String
        tmpNewContentFolder = ""

        Using fNew As New diaMsgBox("Building a new content folder will not remove your old content." & vbCrLf & "Enter the new folder name below", "Build New Content Folder", True, True, True, False, False, 1)
            msgResult = fNew.ShowDialog(Me)
            tmpNewContentFolder = fNew.txtPassword.Text.Trim
            fNew.Close()
            fNew.Dispose()
        End Using

        If msgResult = Windows.Forms.DialogResult.OK Then

            If Not (String.IsNullOrEmpty(tmpNewContentFolder)) Then
                If glob_ProgramSettings IsNot Nothing Then
                    If glob_ProgramSettings.SystemName IsNot Nothing Then
                        If Not String.IsNullOrEmpty(glob_ProgramSettings.SystemName.Trim) Then
                            ' The path is root, system name, then the entered name; the entered
                            ' name was trimmed when read from the dialog.
                            Dim tmpFoldername As String = "D:\LaunchpadContent\" & glob_ProgramSettings.SystemName.ToString.Trim & "\" & tmpNewContentFolder


                            'If directory does not exist, create it. 
                            If Not Directory.Exists(tmpFoldername) Then
                                Directory.CreateDirectory(tmpFoldername)

                                ' Re-checks existence after creating, so later steps only run when
                                ' the folder was actually made.
                                If Directory.Exists(tmpFoldername) Then
                                    If Not (File.Exists(tmpFoldername & "\_LaunchpadRoot.sys")) Then
                                        ' File.Create returns an open stream; disposing it right
                                        ' away leaves an empty marker file without holding a
                                        ' handle on it.
                                        File.Create(tmpFoldername & "\_LaunchpadRoot.sys").Dispose()
                                    End If

                                    If System.IO.Directory.Exists(MediaDir & "DisplayLayouts") Then

                                        Directory.CreateDirectory(tmpFoldername & "\DisplayLayouts")


                                        If System.IO.Directory.Exists(MediaDir & "\DisplayLayouts") Then
                                            ' The overwrite argument is True, so files with the
                                            ' same name in the new DisplayLayouts folder are
                                            ' replaced by the ones copied from the media
                                            ' directory.
                                            My.Computer.FileSystem.CopyDirectory(MediaDir & "\DisplayLayouts", tmpFoldername & "\DisplayLayouts", True)
                                        End If

                                        ' Success is flagged only when the media directory has a
                                        ' DisplayLayouts folder; without it the new folder and
                                        ' marker still exist but no restart is requested.
                                        bTmp = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If

            ' On success the user is told to restart and the form closes itself, with
            ' bConfirmFormClose cleared first so the close runs with that flag off.
            If bTmp Then
                Using fnew As New diaMsgBox("Please restart LaunchPad to apply changes", "Restart Required", True, False, False, True, False, 1)
                    fnew.ShowDialog(Me)
                    fnew.Close()
                    If fnew IsNot Nothing Then fnew.Dispose()
                End Using

                bConfirmFormClose = False
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the form pinned near the top-left corner: if either coordinate goes above 5 it is
    ''' moved back to (0,0). Example: a move to (3,4) is left alone, while (10,0) snaps back.
    ''' Setting Location fires this event again, but with both coordinates at 0 the test fails, so
    ''' it does not loop. Negative coordinates are not corrected.
    ''' </summary>
    Private Sub frmUI_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        Dim p As Point = Me.Location

        If p.X > 5 Or Me.Location.Y > 5 Then
            Me.Location = New Point(0, 0)
        End If
    End Sub

End Class
