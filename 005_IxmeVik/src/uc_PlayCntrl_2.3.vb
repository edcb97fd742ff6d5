' Drives the LIVE layer of the display picked by _3DIndex: turning live video on or off, choosing
' whether an SDI input, black or colour bars feeds it, and managing the five input buttons that
' pick the source. A click on LEDLive goes to ToggleLiveOnOff, which first shows or hides the
' buttons through getPicLiveInputButtonsVisible and then either sends a blank bitmap to frmUI.mvp
' or opens a video device. The input buttons set _LiveSource, call SwitchLiveInput and then
' repaint their highlight with SetpicLiveBGImages. LEDLive.On, _LiveSource, lblLiveSrcDesc and
' glob_BlackmagicSetings.Switcher_SelectedInput are shared state read and written across these
' methods. Before each bitmap or device open, the code sets the transition and easing curve, so
' those apply to the clip that follows. Two helpers at the end fill a clip option's layer number
' and its start, close and rewind flags.
Partial Public Class uc_PlayCntrl_2
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Shows a button for each SDI output in Inline mode when bVisible is True, and hides all five
    ''' buttons when it is False. It returns without even a refresh when there are no output
    ''' settings. When no card is installed or no device is inline, nothing is shown and only the
    ''' refresh runs.
    ''' </summary>
    Private Sub getPicLiveInputButtonsVisible(bVisible As Boolean)
        If glob_OutputSettings Is Nothing Then Exit Sub
        If bVisible Then
            If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                ' Records whether any of the four inline checks revealed a button; the PGM button
                ' is shown only if at least one did.
                Dim bSomethingMadeVisible As Boolean = False

                'Added Logs, JIRA: LPTEST-9, 11/10/2017
                If glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    ' The call sits before Or so it runs for every inline output; once the flag is
                    ' True it stays True for the later checks.
                    bSomethingMadeVisible = picLive_ShowByDeviceName(glob_OutputSettings.SDI_1.Input_DeviceName) Or bSomethingMadeVisible
                    If LOG IsNot Nothing Then LOG.AddMSG("getPicLiveInputButtonsVisible: SDI 1 (Inline) : " & glob_OutputSettings.SDI_1.Input_DeviceName & " Returned " & bSomethingMadeVisible, False)
                End If
                If glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    bSomethingMadeVisible = picLive_ShowByDeviceName(glob_OutputSettings.SDI_2.Input_DeviceName) Or bSomethingMadeVisible
                    If LOG IsNot Nothing Then LOG.AddMSG("getPicLiveInputButtonsVisible: SDI 2 (Inline) : " & glob_OutputSettings.SDI_2.Input_DeviceName & " Returned " & bSomethingMadeVisible, False)
                End If
                If glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    bSomethingMadeVisible = picLive_ShowByDeviceName(glob_OutputSettings.SDI_3.Input_DeviceName) Or bSomethingMadeVisible
                    If LOG IsNot Nothing Then LOG.AddMSG("getPicLiveInputButtonsVisible: SDI 3 (Inline) : " & glob_OutputSettings.SDI_3.Input_DeviceName & " Returned " & bSomethingMadeVisible, False)
                End If
                If glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    bSomethingMadeVisible = picLive_ShowByDeviceName(glob_OutputSettings.SDI_4.Input_DeviceName) Or bSomethingMadeVisible
                    If LOG IsNot Nothing Then LOG.AddMSG("getPicLiveInputButtonsVisible: SDI 4 (Inline) : " & glob_OutputSettings.SDI_4.Input_DeviceName & " Returned " & bSomethingMadeVisible, False)
                End If


                'Make Button PGM Visible
                If bSomethingMadeVisible Then
                    ' Nothing here hides PGM when no button matched, so a PGM button that was
                    ' already visible stays visible.
                    picLive_PGM.Visible = True
                End If
            End If
        Else
            'HIDE ALL INPUT btns
            picLive_1.Visible = False
            picLive_2.Visible = False
            picLive_3.Visible = False
            picLive_4.Visible = False
            picLive_PGM.Visible = False
        End If
        ' Refresh repaints the control at once, so the visibility changes appear immediately.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Picks a button by the first of the digits 1 to 4 found in the name, testing 1 first. For
    ''' example, "Intensity Pro(16 A) 1 4" contains "1", so picLive_1 is shown and True is returned.
    ''' A name with none of these digits returns False and changes nothing. sDevice must not be
    ''' Nothing, because Trim is called on it.
    ''' </summary>
    Private Function picLive_ShowByDeviceName(sDevice As String) As Boolean
        If LOG IsNot Nothing Then LOG.AddMSG("picLive_ShowByDeviceName: " & sDevice, False)
        If sDevice.Trim.ToLower.Contains("1") Then
            picLive_1.Visible = True
            Return True
        ElseIf sDevice.Trim.ToLower.Contains("2") Then
            picLive_2.Visible = True
            Return True
        ElseIf sDevice.Trim.ToLower.Contains("3") Then
            picLive_3.Visible = True
            Return True
        ElseIf sDevice.Trim.ToLower.Contains("4") Then
            picLive_4.Visible = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The click does nothing while Locked is True; otherwise it passes False for both flags, so
    ''' ToggleLiveOnOff flips the current state.
    ''' </summary>
    Private Sub LEDLive_Click(sender As Object, e As EventArgs) Handles LEDLive.Click
        If Locked = True Then Exit Sub
        ToggleLiveOnOff(False, False)
    End Sub


    ''' <summary>
    ''' If only bForceHide is True, live is forced off; if only bForceShow is True, live is forced
    ''' on. When both or neither are True, the state flips from LEDLive.On. A flip toward on needs
    ''' text in lblLiveSrcDesc; with an empty label bGoOn stays False and the off path runs.
    ''' </summary>
    Public Sub ToggleLiveOnOff(Optional bForceHide As Boolean = False, Optional bForceShow As Boolean = False)
        'PickUp Current Trans
        Dim bGoOn As Boolean = False
        If bForceHide = True And bForceShow = False Then
            bGoOn = False 'Go off
        ElseIf bForceHide = False And bForceShow = True Then
            bGoOn = True 'Go on
        Else

            If LEDLive.On Then
                bGoOn = False
            Else
                If Not LEDLive.On And lblLiveSrcDesc.Text <> "" Then
                    bGoOn = True
                End If
            End If
        End If


        'Setup Inputs and Devices are reconnected


        'Transitions

        getPicLiveInputButtonsVisible(bGoOn)
        ' The transition defaults to "Cut" when there are no program settings or no transition is
        ' selected; picLive_4_MouseUp uses the same default.
        Dim sTransName As String = "Cut"
        If glob_ProgramSettings IsNot Nothing AndAlso glob_ProgramSettings.Switcher_SelectedTransition IsNot Nothing Then
            sTransName = glob_ProgramSettings.Switcher_SelectedTransition
        End If
        ' The off path does not close the clip. It sets the transition and easing, then sends a
        ' new 5 x 5 bitmap, whose pixels start as all zero, as the next LIVE frame.
        If Not bGoOn Then
            Try
                'Turn off the LIVE
                '/*'LIVE--------------------------------------------------------------------------------------------------------------
                frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.LIVE, sTransName, 0.3)
                ' The easing is set after the transition and before setNextBitmap, so both
                ' settings apply to the blank frame.
                frmUI.mvp.setNextClipEasingCurve(Me._3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)
                '*********************************************************************************************************
                ' Note: The bitmap may be just minimum dimensions (such as 5 x 5)
                ' The display's native scaling function will resize the bitmap to take up the entire native viewing surface
                Dim bBitmap As Bitmap = Nothing
                'Replace BLACK
                bBitmap = New Bitmap(5, 5, Imaging.PixelFormat.Format32bppArgb)
                If bBitmap IsNot Nothing Then
                    Dim pPointer As IntPtr = IntPtr.Zero
                    Try
                        ' GetPointerFromBMP fills pPointer, and only a non-zero pointer is handed
                        ' on to setNextBitmap, as a 64-bit integer.
                        GetPointerFromBMP(pPointer, bBitmap)
                        If pPointer <> IntPtr.Zero Then
                            frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.LIVE, pPointer.ToInt64())  'Issuing "setBitmap" 
                        End If
                    Catch ex As Exception
                        If ex IsNot Nothing Then
                            Dim sMessage As String = ex.Message
                        End If
                    End Try
                    ' Runs after the inner Try whether or not setNextBitmap threw; the managed
                    ' bitmap is disposed after it.
                    CleanupBitmapPointer(pPointer)
                Else
                    'If not in Locked mode then we re doing a REGULAR STOP
                    If frmUI.aborting() Then
                        Exit Sub
                    End If
                    frmUI.mvp.closeClip(Me._3DIndex, _3DLayers.LIVE)
                    '*'*********************************************************************************************************
                End If
                bBitmap.Dispose()
                bBitmap = Nothing
            Catch ex As Exception

            Finally
                ' Finally clears LEDLive whatever happens in the off path, so the indicator reads
                ' off even if a player call failed.
                LEDLive.On = False
            End Try
        ElseIf bGoOn And lblLiveSrcDesc.Text <> "" Then
            '*'*********************************************************************************************************
            If glob_OutputSettings Is Nothing OrElse Not glob_OutputSettings.IsCardInstalled Then Exit Sub
            Try
                ' If setting the transition or easing throws, the LED is cleared and no source is
                ' opened.
                frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.LIVE, sTransName, 0.3)
                frmUI.mvp.setNextClipEasingCurve(Me._3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)
            Catch ex As Exception
                LEDLive.On = False
                Exit Sub
            End Try

            ' With inline devices, the LED is switched on before the source is opened. If a device
            ' lookup below comes back empty, the sub exits with the LED on and nothing new opened.
            If glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                LEDLive.On = True
                '/*'*********************************************************/
                '/*'       SET LIVE TO CUT                                   */
                '/*'*********************************************************/

                Select Case _LiveSource
                    ' Inputs 1 to 4 each open the first available device name that contains that
                    ' digit, using the display's deinterlace setting.
                    Case Live_Sources.Input1
                        'Turn on and Set the last LIVE input as was Selected by the USER
                        Dim sDevice As String = picLive_GetDeviceNameFromAvailableInputs("1")
                        If String.IsNullOrEmpty(sDevice) Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input2

                        Dim sDevice As String = picLive_GetDeviceNameFromAvailableInputs("2")
                        If String.IsNullOrEmpty(sDevice) Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input3
                        Dim sDevice As String = picLive_GetDeviceNameFromAvailableInputs("3")
                        If String.IsNullOrEmpty(sDevice) Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input4
                        Dim sDevice As String = picLive_GetDeviceNameFromAvailableInputs("4")
                        If String.IsNullOrEmpty(sDevice) Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    ' PGM follows the switcher's recorded selection. A match with one of the four
                    ' SDI input names reopens that input through SwitchLiveInput, but only if that
                    ' output is Inline and its name is not blank. "BLK" and "CLR" go to channels 5
                    ' and 6, and an empty selection falls back to channel 1 with a Cut.
                    Case Live_Sources.PGM
                        ' Note: If SOURCE selected in Switcher is PGM
                        'Then open the LIVE using the button
                        'We need to figure out the SWHITCHER LIVE Selection and switch to it



                        If glob_BlackmagicSetings.Switcher_SelectedInput <> "" Then
                            ' Select Case takes the first case that matches, so if two outputs
                            ' share a device name the lower-numbered one wins; a value that
                            ' matches no case does nothing.
                            Select Case glob_BlackmagicSetings.Switcher_SelectedInput
                                Case glob_OutputSettings.SDI_1.Input_DeviceName
                                    '1
                                    If glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso glob_OutputSettings.SDI_1.Input_DeviceName.Trim <> "" Then
                                        SwitchLiveInput("1", sTransName, False)
                                    End If
                                Case glob_OutputSettings.SDI_2.Input_DeviceName
                                    If glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso glob_OutputSettings.SDI_2.Input_DeviceName.Trim <> "" Then
                                        SwitchLiveInput("2", sTransName, False)
                                    End If
                                Case glob_OutputSettings.SDI_3.Input_DeviceName
                                    If glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso glob_OutputSettings.SDI_3.Input_DeviceName.Trim <> "" Then
                                        SwitchLiveInput("3", sTransName, False)
                                    End If
                                Case glob_OutputSettings.SDI_4.Input_DeviceName
                                    If glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso glob_OutputSettings.SDI_4.Input_DeviceName.Trim <> "" Then
                                        SwitchLiveInput("4", sTransName, False)
                                    End If
                                Case "BLK"
                                    SwitchLiveInput("5", sTransName, False)
                                Case "CLR"
                                    SwitchLiveInput("6", sTransName, False)
                            End Select
                        Else
                            SwitchLiveInput("1", "Cut", False)
                        End If

                End Select
            Else
                ' With no inline devices, the first entry of the available input list is opened
                ' directly and _LiveSource is ignored. The LED is set only when that entry exists
                ' and is not empty; otherwise it keeps its previous state.
                If Not frmUI.aborting() Then
                    'Switch to the FIRST FOUND SDI INPUT
                    If glob_OutputSettings.lstAvailableInputDeviceNames IsNot Nothing AndAlso _
                                glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 AndAlso _
                                    glob_OutputSettings.lstAvailableInputDeviceNames(0) <> "" Then
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_OutputSettings.lstAvailableInputDeviceNames(0), Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                        LEDLive.On = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The channel is "1" to "4" for inputs, "5" or "BLK" for black, and "6" or "CLR" for colour
    ''' bars. Calls from the side panel act only while _LiveSource is PGM. While live is off nothing
    ''' is sent to the player, but Switcher_SelectedInput is still updated, so the PGM path later
    ''' reopens that choice.
    ''' </summary>
    Public Sub SwitchLiveInput(sInputChannel As String, Optional sTransitionName As String = "Cut", Optional bCalledFromSwitcherSidePanel As Boolean = False)
        'NOTE: This Sub switches the LIVE by PREFERENCE
        If Not SwitcherModeSupported Then Exit Sub
        If bCalledFromSwitcherSidePanel Then 'Only switch live if live is picked as the Custom Layer "Fade"
            If _LiveSource <> Live_Sources.PGM Then Exit Sub
        End If

        ' The aliases are mapped before the numeric test; Trim and ToUpper let " clr" and "blk"
        ' match too.
        If sInputChannel.Trim.ToUpper = "CLR" Then sInputChannel = "6"
        If sInputChannel.Trim.ToUpper = "BLK" Then sInputChannel = "5"
        ' Any other text, for example "PGM", fails IsNumeric and ends the call here.
        If sInputChannel.Trim = "" OrElse Not IsNumeric(sInputChannel.Trim) Then Exit Sub


        '/*'*********************************************************/
        '/*'       SETUP TRANSITION: CUT OR TRANS                    */
        '/*'*********************************************************/
        If LEDLive.On Then
            ' Transition, easing and resize settings reach the player only while live is on. The
            ' Next variant sets the incoming clip and setClipResizeOption sets the current one;
            ' both use STRETCH or FILL according to bStretchLive. A False return is only logged
            ' and switching continues.
            If Not frmUI.mvp.setNextClipTransition(Me._3DIndex, _3DLayers.LIVE, sTransitionName, 0.3) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipTransition Returned FALSE", True)
            End If
            If Not frmUI.mvp.setNextClipEasingCurve(Me._3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0) Then
                If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipEasingCurve Returned FALSE", True)
            End If
            'Setup SCALING
            If Displays(_3DIndex).bStretchLive Then
                If Not frmUI.mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.LIVE, clsMediaView2.Resize_Aspect.Resize_STRETCH, clsMediaView2.Resize_Mode.Resize_WithinParent) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipResizeOption Returned FALSE", True)
                End If
                If Not frmUI.mvp.setClipResizeOption(Me._3DIndex, _3DLayers.LIVE, clsMediaView2.Resize_Aspect.Resize_STRETCH, clsMediaView2.Resize_Mode.Resize_WithinParent) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setClipResizeOption Returned FALSE", True)
                End If
            Else
                If Not frmUI.mvp.setNextClipResizeOption(Me._3DIndex, _3DLayers.LIVE, clsMediaView2.Resize_Aspect.Resize_FILL, clsMediaView2.Resize_Mode.Resize_WithinParent) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipResizeOption Returned FALSE", True)
                End If
                If Not frmUI.mvp.setClipResizeOption(Me._3DIndex, _3DLayers.LIVE, clsMediaView2.Resize_Aspect.Resize_FILL, clsMediaView2.Resize_Mode.Resize_WithinParent) Then
                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setClipResizeOption Returned FALSE", True)
                End If
            End If
        End If
        '*'*********************************************************/
        Select Case CInt(sInputChannel)
            ' Black loads switcher_black.bmp from the application folder and sends it as the next
            ' LIVE frame. If the file is missing, the sub returns before "BLK" is recorded; with
            ' live off, only the selection is recorded.
            Case 5 'BLK
                If LEDLive.On Then
                    '/*'*********************************************************/
                    '/*'        LOAD SWITCHER_BLACK.bmp TO DISPLAY                */
                    '/*'*********************************************************/
                    Dim sClrFile As String = My.Application.Info.DirectoryPath

                    ' A backslash is added only when the folder path does not already end with
                    ' one.
                    If Not sClrFile.EndsWith("\") Then
                        sClrFile += "\"
                    End If
                    sClrFile += "switcher_black.bmp"

                    If glob_FileExists(sClrFile) Then
                        'Load it to the display

                        Dim pPointer As IntPtr = IntPtr.Zero
                        ' A new Bitmap is built from the loaded image before its pointer is taken;
                        ' both objects are disposed once the frame is sent.
                        Dim imgx As Image = SafeImageFromFile(sClrFile)
                        If imgx IsNot Nothing Then
                            Dim bBitmap As Bitmap = Nothing
                            'Replace BLACK
                            Try
                                '/*'*********************************************************/
                                '/*'         CONTINUE TO REGULAR LOAD                        */
                                '/*'*********************************************************/
                                bBitmap = New Bitmap(imgx)
                            Catch ex As Exception
                                bBitmap = Nothing
                            End Try
                            If bBitmap IsNot Nothing Then
                                Try
                                    GetPointerFromBMP(pPointer, bBitmap)
                                Catch ex As Exception
                                    pPointer = IntPtr.Zero
                                End Try
                                If pPointer <> IntPtr.Zero Then
                                    Try
                                        frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.LIVE, pPointer.ToInt64())  'Issuing "setBitmap" 
                                    Catch ex As Exception
                                        If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextBitmap: " & ex.Message, True)
                                    End Try
                                End If
                                ' This runs on every branch. The Catch block resets pPointer to
                                ' Zero when getting the pointer fails.
                                CleanupBitmapPointer(pPointer)
                                bBitmap.Dispose()
                                bBitmap = Nothing
                            End If
                            imgx.Dispose()
                            imgx = Nothing
                        End If

                        ' The description becomes "Black" even if setNextBitmap threw, because
                        ' that failure is only logged.
                        SetLiveDesc("Black", True)
                    Else
                        Exit Sub
                    End If
                End If
                glob_BlackmagicSetings.Switcher_SelectedInput = "BLK"
                Exit Sub

            ' Colour bars follow the same steps as black, using SMPTE_Color_Bars.bmp, the label
            ' "Color Bars" and the recorded value "CLR".
            Case 6 'CLR
                If LEDLive.On Then
                    '/*'*********************************************************/
                    '/*'        LOAD SMPTE_Color_Bars.bmp TO DISPLAY                */
                    '/*'*********************************************************/
                    Dim sClrFile As String = My.Application.Info.DirectoryPath

                    If Not sClrFile.EndsWith("\") Then
                        sClrFile += "\"
                    End If
                    sClrFile += "SMPTE_Color_Bars.bmp"

                    If glob_FileExists(sClrFile) Then
                        'Load it to the display

                        Dim pPointer As IntPtr = IntPtr.Zero
                        Dim imgx As Image = SafeImageFromFile(sClrFile)
                        If imgx IsNot Nothing Then
                            Dim bBitmap As Bitmap = Nothing
                            'Replace BLACK
                            Try
                                '/*'*********************************************************/
                                '/*'         CONTINUE TO REGULAR LOAD                        */
                                '/*'*********************************************************/
                                bBitmap = New Bitmap(imgx)
                            Catch ex As Exception
                                bBitmap = Nothing
                            End Try
                            If bBitmap IsNot Nothing Then
                                Try
                                    GetPointerFromBMP(pPointer, bBitmap)
                                Catch ex As Exception
                                    pPointer = IntPtr.Zero
                                End Try
                                If pPointer <> IntPtr.Zero Then
                                    Try
                                        frmUI.mvp.setNextBitmap(Me._3DIndex, _3DLayers.LIVE, pPointer.ToInt64())  'Issuing "setBitmap" 
                                    Catch ex As Exception
                                        If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextBitmap: " & ex.Message, True)
                                    End Try
                                End If
                                ' The pointer is cleaned up before the bitmap is disposed, on
                                ' every branch, including when pPointer was reset to Zero.
                                CleanupBitmapPointer(pPointer)
                                bBitmap.Dispose()
                                bBitmap = Nothing
                            End If
                            imgx.Dispose()
                            imgx = Nothing
                        End If

                        SetLiveDesc("Color Bars", True)
                    Else
                        Exit Sub
                    End If
                End If
                glob_BlackmagicSetings.Switcher_SelectedInput = "CLR"
                Exit Sub
            Case Else

                ' Any other number picks the first available device name that contains the channel
                ' text as a substring. For example, channel "2" against "Dev 1" and "Dev 2" picks
                ' "Dev 2", while channel 7 with no such name changes nothing.
                If Not glob_OutputSettings Is Nothing AndAlso Not glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing AndAlso glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                    Dim SDI As String = ""  'EXAMPLE: SDI "Intensity Pro(16 A) 1 4"
                    Dim bDevicePicked As Boolean = False

                    'GET/PICKUP THE DeviceName for List of Input Devices for this SDI
                    For Each SDI In glob_OutputSettings.lstAvailableInputDeviceNames
                        'Retrieve each SDI in the Live LIST -> MAy need to split NUMBER / Input Name (Some cards have ONE "28"-> Input NAME, and the Second part is the NUMBER)
                        If SDI.Trim.ToLower.Contains(sInputChannel.Trim.ToLower) Then
                            bDevicePicked = True
                            Exit For
                        End If
                    Next

                    If bDevicePicked And SDI.Trim <> "" Then
                        'Start the LOAD
                        '/*'*********************************************************/
                        '/*'         CONTINUE TO REGULAR LOAD                        */
                        '/*'*********************************************************/
                        If LEDLive.On Then

                            Try
                                ' A failure to open is only logged; the description and the
                                ' recorded selection are still updated afterwards.
                                frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, SDI, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                            Catch ex As Exception
                                If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                                    If LOG IsNot Nothing Then LOG.AddMSG("ucPlayCntrl:SwitchLiveInput -> " & ex.Message, True)
                                End If
                            End Try
                            SetLiveDesc(SDI, True)
                        End If
                        ' Recorded even while live is off, so turning live on through PGM later
                        ' reopens this device.
                        glob_BlackmagicSetings.Switcher_SelectedInput = SDI

                    End If
                Else
                    'Not Supported
                End If

        End Select

    End Sub


    ''' <summary>
    ''' One handler serves all four buttons. It tests digits from 4 down, and because the control
    ''' names differ only in their digit, each button maps to its own input. _LiveSource is set
    ''' before switching, so a later ToggleLiveOnOff reopens the same input. A sender that is not a
    ''' PictureBox leaves pic as Nothing, and nothing happens.
    ''' </summary>
    Private Sub picLive_4_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_1.MouseUp, picLive_2.MouseUp, picLive_3.MouseUp, picLive_4.MouseUp
        Dim pic As PictureBox = Nothing
        Try
            pic = DirectCast(sender, PictureBox)
        Catch ex As Exception
            pic = Nothing
        End Try

        Dim sTransName As String = "Cut"
        If glob_ProgramSettings IsNot Nothing AndAlso glob_ProgramSettings.Switcher_SelectedTransition IsNot Nothing Then
            sTransName = glob_ProgramSettings.Switcher_SelectedTransition
        End If

        If pic IsNot Nothing Then
            If pic.Name.Trim.ToLower.Contains("4") Then
                _LiveSource = Live_Sources.Input4
                SwitchLiveInput("4", sTransName, False)
                SetpicLiveBGImages("4")
            ElseIf pic.Name.Trim.ToLower.Contains("3") Then
                _LiveSource = Live_Sources.Input3
                SwitchLiveInput("3", sTransName, False)
                SetpicLiveBGImages("3")
            ElseIf pic.Name.Trim.ToLower.Contains("2") Then
                _LiveSource = Live_Sources.Input2
                SwitchLiveInput("2", sTransName, False)
                SetpicLiveBGImages("2")
            ElseIf pic.Name.Trim.ToLower.Contains("1") Then
                _LiveSource = Live_Sources.Input1
                SwitchLiveInput("1", sTransName, False)
                SetpicLiveBGImages("1")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first available name that contains sNumber, or "" when there are no settings, no
    ''' list or no match; callers read "" as a reason to exit. For example, "3" against "Dev 1" and
    ''' "Dev 3" returns "Dev 3".
    ''' </summary>
    Private Function picLive_GetDeviceNameFromAvailableInputs(sNumber As String) As String
        'sNumber = 1 ... 4
        Dim sDeviceName As String = ""
        If glob_OutputSettings Is Nothing Then Return sDeviceName

        If glob_OutputSettings.lstAvailableInputDeviceNames IsNot Nothing AndAlso glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
            For Each SDI As String In glob_OutputSettings.lstAvailableInputDeviceNames
                If SDI.Trim.ToLower.Contains(sNumber.Trim.ToLower) Then
                    sDeviceName = SDI
                    Return sDeviceName
                End If
            Next
        End If
        Return sDeviceName
    End Function

    Private Sub picLive_PGM_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_PGM.MouseUp
        ' _LiveSource becomes PGM even when aborting, so the next toggle follows the switcher. The
        ' transitions here are fixed ("Cut" and "Crossfade") rather than taken from the program
        ' settings, and the highlight is not updated when aborting.
        _LiveSource = Live_Sources.PGM
        If frmUI.aborting Then Exit Sub

        Dim sDevice As String = glob_BlackmagicSetings.Switcher_SelectedInput
        ' BLK, CLR or no selection go through SwitchLiveInput, as in ToggleLiveOnOff's PGM branch;
        ' a device name is opened only while live is on.
        If sDevice = "" Then
            SwitchLiveInput("1", "Cut")
        ElseIf sDevice = "BLK" OrElse sDevice = "CLR" Then
            SwitchLiveInput(sDevice, "Crossfade")
        ElseIf LEDLive.On Then
            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
        End If
        SetpicLiveBGImages("PGM")
    End Sub

    ''' <summary>
    ''' Turns the chosen button green and the other four white. Any other value, such as "5", leaves
    ''' every image unchanged; ToUpper lets "pgm" match.
    ''' </summary>
    Private Sub SetpicLiveBGImages(sSelectedInput As String)
        Select Case sSelectedInput.ToUpper
            Case "1"
                picLive_1.BackgroundImage = My.Resources._1_green_32
                picLive_2.BackgroundImage = My.Resources._2_white_32
                picLive_3.BackgroundImage = My.Resources._3_white_32
                picLive_4.BackgroundImage = My.Resources._4_white_32
                picLive_PGM.BackgroundImage = My.Resources.PGM_white_32
            Case "2"

                picLive_1.BackgroundImage = My.Resources._1_white_32
                picLive_2.BackgroundImage = My.Resources._2_green_32
                picLive_3.BackgroundImage = My.Resources._3_white_32
                picLive_4.BackgroundImage = My.Resources._4_white_32
                picLive_PGM.BackgroundImage = My.Resources.PGM_white_32
            Case "3"

                picLive_1.BackgroundImage = My.Resources._1_white_32
                picLive_2.BackgroundImage = My.Resources._2_white_32
                picLive_3.BackgroundImage = My.Resources._3_green_32
                picLive_4.BackgroundImage = My.Resources._4_white_32
                picLive_PGM.BackgroundImage = My.Resources.PGM_white_32
            Case "4"

                picLive_1.BackgroundImage = My.Resources._1_white_32
                picLive_2.BackgroundImage = My.Resources._2_white_32
                picLive_3.BackgroundImage = My.Resources._3_white_32
                picLive_4.BackgroundImage = My.Resources._4_green_32
                picLive_PGM.BackgroundImage = My.Resources.PGM_white_32
            Case "PGM"

                picLive_1.BackgroundImage = My.Resources._1_white_32
                picLive_2.BackgroundImage = My.Resources._2_white_32
                picLive_3.BackgroundImage = My.Resources._3_white_32
                picLive_4.BackgroundImage = My.Resources._4_white_32
                picLive_PGM.BackgroundImage = My.Resources.PGM_green_32
        End Select
    End Sub

    ''' <summary>
    ''' The ".TMP" test is case-sensitive, so only that exact text gets the layer pair described
    ''' below and every other value gets the play pair. myCO is passed ByRef, so the caller's
    ''' variable receives the layer even if the option type is a value type.
    ''' </summary>
    Private Sub SetupClipOption_Layer(ByRef myCO As glob_mvPlay2_ClipOption, FI As String, bPlayOnBGLayer As Boolean)

        'Set .Layer
        If FI = ".TMP" Then
            '"Layer_TransBG  = 4
            '"Layer_TransFG  = 6
            If bPlayOnBGLayer Then
                myCO.Layer = 4
            Else
                myCO.Layer = 6
            End If
        Else
            '"Layer_PlayN    = 2
            '"Layer_Play     = 7
            If bPlayOnBGLayer Then
                myCO.Layer = 2
            Else
                myCO.Layer = 7
            End If
        End If
    End Sub


    ''' <summary>
    ''' Playlist calls ignore bAutoStart and AutoClose: a normal playlist clip starts automatically
    ''' and a preloaded one waits, and neither closes nor rewinds. Non-playlist calls take the
    ''' caller's flags whether or not the clip is preloaded, and AutoRewind follows AutoClose. For
    ''' example, a non-playlist call with AutoClose True sets both AutoClose and AutoRewind to True.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistOrPreload(ByRef myCO As glob_mvPlay2_ClipOption, bCalledByPlayList As Boolean, PreLoadClip As Boolean, bAutoStart As Boolean, AutoClose As Boolean)
        If bCalledByPlayList And Not PreLoadClip Then
            myCO.AutoStart = True
            myCO.AutoClose = False
            myCO.AutoRewind = False
        ElseIf bCalledByPlayList And PreLoadClip Then
            myCO.AutoStart = False
            myCO.AutoClose = False
            myCO.AutoRewind = False
        ElseIf Not bCalledByPlayList And PreLoadClip Then
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
        Else
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
        End If
    End Sub


End Class
