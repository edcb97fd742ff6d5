' Drives the live-input layer of one display slot (_3DIndex) through frmUI.mvp: it shows or hides
' the numbered live-input boxes and the PGM box, turns live on or off, switches the live source to
' a capture device, a black image or colour bars, and highlights the chosen box. Input numbers are
' tied to devices by finding the digit inside a device name from
' glob_OutputSettings.lstAvailableInputDeviceNames. LEDLive.On, _LiveSource and
' glob_BlackmagicSetings.Switcher_SelectedInput are shared state: SwitchLiveInput writes the
' selection and acts only while the LED is on, and the PGM handler and ToggleLiveOnOff read that
' selection back. Most calls into frmUI.mvp are preceded by a check of frmUI.aborting so the work
' stops part-way once the form is aborting. A separate helper rebuilds a media path inside the
' clip directory according to its extension.
Imports System.IO

Partial Public Class uc_PlayCntrl
    Inherits UserControl

    ''' <summary>
    ''' With bVisible True, buttons are shown only when a card is installed and some output is in
    ''' inline mode, and only for outputs whose mode is Inline; with bVisible False all five boxes
    ''' are hidden. Nothing happens, not even the Refresh, while glob_OutputSettings is Nothing.
    ''' </summary>
    Private Sub getPicLiveInputButtonsVisible(ByVal bVisible As Boolean)
        If Not glob_OutputSettings Is Nothing Then
            If bVisible = True Then
                If glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
                    Dim bShownAny As Boolean = False
                    ' The PGM button appears if any inline output showed a button. Buttons already
                    ' visible are never hidden on this path.
                    If glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                        ' Or does not short-circuit, so the helper runs for every inline output,
                        ' and the flag stays True once any one of them found a matching box.
                        bShownAny = picLive_ShowByDeviceName(glob_OutputSettings.SDI_1.Input_DeviceName) Or bShownAny
                    End If
                    If glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                        bShownAny = picLive_ShowByDeviceName(glob_OutputSettings.SDI_2.Input_DeviceName) Or bShownAny
                    End If
                    If glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                        bShownAny = picLive_ShowByDeviceName(glob_OutputSettings.SDI_3.Input_DeviceName) Or bShownAny
                    End If
                    If glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                        bShownAny = picLive_ShowByDeviceName(glob_OutputSettings.SDI_4.Input_DeviceName) Or bShownAny
                    End If
                    If bShownAny = True Then
                        picLive_PGM.Visible = True
                    End If
                End If
            Else
                picLive_1.Visible = False
                picLive_2.Visible = False
                picLive_3.Visible = False
                picLive_4.Visible = False
                picLive_PGM.Visible = False
            End If
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The digits 1 to 4 are tried in that order and the first one found decides, so a name such as
    ''' "Capture 12" shows picLive_1 and returns True. A name with none of these digits shows
    ''' nothing and returns False.
    ''' </summary>
    Private Function picLive_ShowByDeviceName(ByVal sDevice As String) As Boolean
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
    ''' Clicks are ignored while the control is Locked.
    ''' </summary>
    Private Sub LEDLive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LEDLive.Click
        If Locked = False Then ToggleLiveOnOff()
    End Sub

    ''' <summary>
    ''' The new state is the opposite of LEDLive.On, except that turning on needs a non-empty
    ''' lblLiveSrcDesc. If the LED is off and the description is empty, bOn keeps its default False,
    ''' so the off path runs again.
    ''' </summary>
    Public Sub ToggleLiveOnOff()
        Dim bOn As Boolean
        If LEDLive.On = True Then
            bOn = False
        ElseIf LEDLive.On = False And lblLiveSrcDesc.Text <> "" Then
            bOn = True
        End If

        ' Depending on what if anything, is Live in this _3DIndex, will show the live button if and only if there is a live
        getPicLiveInputButtonsVisible(bOn)

        ' Turning off crossfades over 0.3 with a linear easing curve into a blank 5 by 5 ARGB
        ' bitmap on the LIVE layer, then records the LED as off.
        If bOn = False Then
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, "Crossfade", 0.3)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)
            Dim bm As System.Drawing.Bitmap
            bm = New System.Drawing.Bitmap(5, 5, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            If bm Is Nothing = False Then
                Dim hBitmap As System.IntPtr
                hBitmap = System.IntPtr.Zero
                Try
                    ' If no GDI handle can be made, hBitmap stays Zero and setNextBitmap is
                    ' skipped, but the LED is still switched off below.
                    hBitmap = bm.GetHbitmap
                Catch ex As Exception
                    hBitmap = System.IntPtr.Zero
                End Try
                If frmUI.aborting Then Exit Sub
                If hBitmap <> System.IntPtr.Zero Then
                    frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, hBitmap)
                End If
            Else
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.closeClip(_3DIndex, _3DLayers.LIVE)
            End If
            bm.Dispose()
            bm = Nothing

            '------------------------------------------------------------------------------------------
            'STORE NEW STATE GLOBALLY
            LEDLive.On = False 'STORE NEW STATE GLOBALLY
            '------------------------------------------------------------------------------------------

            Exit Sub 'See ya later!
        End If

        ' Turning on uses the same 0.3 crossfade and linear easing before the source is chosen.
        If bOn = True And lblLiveSrcDesc.Text <> "" Then
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, "Crossfade", 0.3)
            If frmUI.aborting Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)

            ' With a card installed and some output inline, the source comes from _LiveSource;
            ' otherwise the code falls through to opening the first available device further down.
            If (glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True) Then

                Select Case _LiveSource
                    Case Live_Sources.Input1
                        If frmUI.aborting Then Exit Sub
                        ' The device is the first available input whose name contains "1"; if none
                        ' does, nothing is opened, yet the LED is still set on after the Select.
                        Dim sPath As String = picLive_GetDeviceNameFromAvailableInputs("1")
                        If Not String.IsNullOrEmpty(sPath) Then
                            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sPath, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                        End If

                    Case Live_Sources.Input2
                        If frmUI.aborting Then Exit Sub
                        Dim sPath As String = picLive_GetDeviceNameFromAvailableInputs("2")
                        If Not String.IsNullOrEmpty(sPath) Then
                            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sPath, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                        End If

                    Case Live_Sources.Input3
                        If frmUI.aborting Then Exit Sub
                        Dim sPath As String = picLive_GetDeviceNameFromAvailableInputs("3")
                        If Not String.IsNullOrEmpty(sPath) Then
                            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sPath, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                        End If

                    Case Live_Sources.Input4
                        If frmUI.aborting Then Exit Sub
                        Dim sPath As String = picLive_GetDeviceNameFromAvailableInputs("4")
                        If Not String.IsNullOrEmpty(sPath) Then
                            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sPath, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                        End If

                    ' SwitchLiveInput acts only while LEDLive.On is True, so the LED is set before
                    ' the switcher selection is replayed.
                    Case Live_Sources.PGM
                        LEDLive.On = True
                        If Not glob_BlackmagicSetings.Switcher_SelectedInput = "" Then

                            ' The stored selection is matched against each SDI output's input
                            ' device name in order, and the first equal Case wins. That output
                            ' must also be Inline with a non-blank name, otherwise no switch
                            ' happens.
                            Select Case glob_BlackmagicSetings.Switcher_SelectedInput

                                Case glob_OutputSettings.SDI_1.Input_DeviceName
                                    If glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso Not glob_OutputSettings.SDI_1.Input_DeviceName.Trim = "" Then
                                        SwitchLiveInput("1", "Crossfade")
                                    End If

                                Case glob_OutputSettings.SDI_2.Input_DeviceName
                                    If glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso Not glob_OutputSettings.SDI_2.Input_DeviceName.Trim = "" Then
                                        SwitchLiveInput("2", "Crossfade")
                                    End If

                                Case glob_OutputSettings.SDI_3.Input_DeviceName
                                    If glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso Not glob_OutputSettings.SDI_3.Input_DeviceName.Trim = "" Then
                                        SwitchLiveInput("3", "Crossfade")
                                    End If

                                Case glob_OutputSettings.SDI_4.Input_DeviceName
                                    If glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline AndAlso Not glob_OutputSettings.SDI_4.Input_DeviceName.Trim = "" Then
                                        SwitchLiveInput("4", "Crossfade")
                                    End If

                                ' BLK and CLR are passed to SwitchLiveInput as channels 5 and 6,
                                ' which load the black and colour-bar images.
                                Case "BLK"
                                    SwitchLiveInput("5", "Crossfade")

                                Case "CLR"
                                    SwitchLiveInput("6", "Crossfade")

                            End Select
                        Else
                            'Switch it back to 1
                            SwitchLiveInput("1")

                        End If

                End Select

                ' On the card path the LED is set on and the method returns whether or not a
                ' device was opened, so the fallback below is skipped.
                LEDLive.On = True
                Exit Sub

            End If

            ' Without a card or inline output, the first entry in the available-device list is
            ' opened when it is non-empty, and only then is the LED set on.
            If frmUI.aborting Then Exit Sub
            If glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing = False Then    'just checking to make sure we can check
                If glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                    If glob_OutputSettings.lstAvailableInputDeviceNames(0) <> "" Then

                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_OutputSettings.lstAvailableInputDeviceNames(0), Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                        '------------------------------------------------------------------------------------------
                        'STORE NEW STATE GLOBALLY
                        LEDLive.On = True 'STORE NEW STATE GLOBALLY
                        '------------------------------------------------------------------------------------------
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when SwitcherModeSupported is True, _LiveSource is 0 and the LED is on. It accepts
    ''' "1" to "4" for devices, "5" or "BLK" for black and "6" or "CLR" for colour bars. On success
    ''' it stores the selection in Switcher_SelectedInput and updates the live description through
    ''' SetLiveDesc.
    ''' </summary>
    Public Sub SwitchLiveInput(ByVal sInputChannel As String, Optional ByVal sTransitionName As String = "Cut")
        If SwitcherModeSupported = True Then
            If _LiveSource = 0 Then

                If LEDLive.On = True Then

                    ' The text aliases are compared after trimming and upper-casing, so "blk"
                    ' becomes "5" and passes the numeric check below. Any other non-numeric text
                    ' does nothing.
                    If sInputChannel.Trim.ToUpper = "CLR" Then sInputChannel = "6"
                    If sInputChannel.Trim.ToUpper = "BLK" Then sInputChannel = "5"

                    If sInputChannel.Trim <> "" Then
                        Dim bOK As Boolean = False

                        If IsNumeric(sInputChannel.Trim) Then
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, sTransitionName, 0.3)
                            If frmUI.aborting Then Exit Sub
                            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)

                            ' The resize option is set on both the next and the current LIVE clip,
                            ' stretching when Displays(_3DIndex).bStretchLive is True and zooming
                            ' and cropping otherwise.
                            If Displays(_3DIndex).bStretchLive = True Then
                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)
                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)

                            Else
                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)
                                If frmUI.aborting Then Exit Sub
                                frmUI.mvp.setClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)
                            End If

                            ' The trimmed text passed IsNumeric, so for example "3" converts to 3.
                            Dim lLiveSelectInput As Integer = CType(sInputChannel, Integer)
                            If frmUI.aborting Then Exit Sub
                            If lLiveSelectInput = 5 Then
                                ' The black image is looked for as switcher_black.bmp in the
                                ' application directory, with a backslash added when the directory
                                ' lacks one.
                                Dim sBlackPath As String = My.Application.Info.DirectoryPath
                                If Not sBlackPath.EndsWith("\") Then sBlackPath = sBlackPath & "\"
                                sBlackPath = sBlackPath & "switcher_black.bmp"
                                If File.Exists(sBlackPath) = True Then
                                    Dim hBitmap As System.IntPtr = System.IntPtr.Zero
                                    ' The file is loaded through SafeImageFromFile and drawn into
                                    ' a new Bitmap so a GDI handle can be taken. Both images are
                                    ' disposed once the handle has been passed on.
                                    Dim imgSource As Image = SafeImageFromFile(sBlackPath)
                                    If imgSource Is Nothing = False Then
                                        Dim bm As System.Drawing.Bitmap = Nothing
                                        Try
                                            bm = New System.Drawing.Bitmap(imgSource)
                                        Catch ex As Exception
                                            bm = Nothing
                                        End Try
                                        If bm Is Nothing = False Then
                                            Try
                                                hBitmap = bm.GetHbitmap
                                            Catch ex As Exception
                                                hBitmap = System.IntPtr.Zero
                                            End Try
                                            If frmUI.aborting Then Exit Sub
                                            If hBitmap <> System.IntPtr.Zero Then
                                                ' The handle goes over as a 64-bit integer, and the
                                                ' Boolean result of setNextBitmap decides whether
                                                ' the selection is recorded.
                                                bOK = frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, hBitmap.ToInt64)
                                            End If
                                            bm.Dispose()
                                            bm = Nothing
                                        End If
                                        imgSource.Dispose()
                                        imgSource = Nothing
                                    End If

                                    ' Only a successful setNextBitmap stores "BLK" and sets the
                                    ' description to "Black". A failed load or hand-off leaves
                                    ' both unchanged.
                                    If bOK = True Then
                                        glob_BlackmagicSetings.Switcher_SelectedInput = "BLK"
                                        SetLiveDesc("Black", True)
                                        Exit Sub
                                    End If
                                Else
                                    ' A missing black image is logged, and the method returns with
                                    ' no other change.
                                    LOG.AddMSG("Path to Black image could not be found", True)
                                    Exit Sub
                                End If

                            ElseIf lLiveSelectInput = 6 Then
                                ' The colour-bar path repeats the black path with
                                ' SMPTE_Color_Bars.bmp, storing "CLR" and "Color Bars" on success.
                                Dim sCbarsPath As String = My.Application.Info.DirectoryPath
                                If Not sCbarsPath.EndsWith("\") Then sCbarsPath = sCbarsPath & "\"
                                sCbarsPath = sCbarsPath & "SMPTE_Color_Bars.bmp"
                                If File.Exists(sCbarsPath) = True Then

                                    Dim hBitmap As System.IntPtr = System.IntPtr.Zero
                                    Dim imgSource As Image = SafeImageFromFile(sCbarsPath)
                                    If imgSource Is Nothing = False Then
                                        Dim bm As System.Drawing.Bitmap = Nothing
                                        Try
                                            bm = New System.Drawing.Bitmap(imgSource)
                                        Catch ex As Exception
                                            bm = Nothing
                                        End Try
                                        If bm Is Nothing = False Then
                                            Try
                                                hBitmap = bm.GetHbitmap
                                            Catch ex As Exception
                                                hBitmap = System.IntPtr.Zero
                                            End Try
                                            If frmUI.aborting Then Exit Sub
                                            If hBitmap <> System.IntPtr.Zero Then
                                                bOK = frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, hBitmap.ToInt64)
                                            End If
                                            bm.Dispose()
                                            bm = Nothing
                                        End If
                                        imgSource.Dispose()
                                        imgSource = Nothing
                                    End If

                                    If bOK = True Then
                                        glob_BlackmagicSetings.Switcher_SelectedInput = "CLR"
                                        SetLiveDesc("Color Bars", True)
                                        Exit Sub
                                    End If
                                Else
                                    LOG.AddMSG("Path to Colorbars image could not be found", True)
                                    Exit Sub
                                End If
                            Else
                                ' Any other number picks the first available device whose name
                                ' contains that number as text; for example "3" against "Capture
                                ' 1", "Capture 3" opens "Capture 3".
                                If Not glob_OutputSettings Is Nothing Then   'just checking to make sure we can check
                                    If Not glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then    'just checking to make sure we can check
                                        If glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                                            Dim sItemx As String = ""
                                            Dim bFound As Boolean = False
                                            For Each sItemx In glob_OutputSettings.lstAvailableInputDeviceNames
                                                If sItemx.Trim.ToLower.Contains(sInputChannel.Trim.ToLower) Then
                                                    bFound = True
                                                    Exit For
                                                End If
                                            Next
                                            ' After a loop that finds nothing, sItemx still holds
                                            ' the last list entry, so bFound is what stops an
                                            ' unmatched device from being opened.
                                            If bFound = True And sItemx.Trim <> "" Then

                                                bOK = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sItemx, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                                                If bOK = True Then
                                                    ' The full device name is stored, and
                                                    ' picLive_PGM_MouseUp later opens it directly while
                                                    ' ToggleLiveOnOff compares it with the SDI device
                                                    ' names.
                                                    glob_BlackmagicSetings.Switcher_SelectedInput = sItemx
                                                    SetLiveDesc(sItemx, True)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles all four numbered boxes and tells them apart by a digit in the control's Name,
    ''' checked from 4 down to 1. _LiveSource changes even when no matching device exists, but the
    ''' device is opened and the box highlighted only when a device name is found.
    ''' </summary>
    Private Sub picLive_4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLive_1.MouseUp, picLive_2.MouseUp, picLive_3.MouseUp, picLive_4.MouseUp
        Dim picBox As PictureBox = Nothing

        Try
            picBox = CType(sender, PictureBox)
        Catch ex As Exception
            picBox = Nothing
        End Try
        If picBox Is Nothing = False Then

            If picBox.Name.Trim.ToLower.Contains("4") Then
                '-----------------------------------------
                _LiveSource = Live_Sources.Input4
                '-----------------------------------------

                Dim sLiveInput4 As String = picLive_GetDeviceNameFromAvailableInputs("4")
                If Not String.IsNullOrEmpty(sLiveInput4) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sLiveInput4, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("4")
                End If

            ElseIf picBox.Name.Trim.ToLower.Contains("3") Then
                '-----------------------------------------
                _LiveSource = Live_Sources.Input3
                '-----------------------------------------
                Dim sLiveInput3 As String = picLive_GetDeviceNameFromAvailableInputs("3")
                If Not String.IsNullOrEmpty(sLiveInput3) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sLiveInput3, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("3")
                End If

            ElseIf picBox.Name.Trim.ToLower.Contains("2") Then
                '-----------------------------------------
                _LiveSource = Live_Sources.Input2
                '-----------------------------------------
                Dim sLiveInput2 As String = picLive_GetDeviceNameFromAvailableInputs("2")
                If Not String.IsNullOrEmpty(sLiveInput2) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sLiveInput2, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("2")
                End If

            ElseIf picBox.Name.Trim.ToLower.Contains("1") Then
                '-----------------------------------------
                _LiveSource = Live_Sources.Input1
                '-----------------------------------------
                Dim sLiveInput1 As String = picLive_GetDeviceNameFromAvailableInputs("1")
                If Not String.IsNullOrEmpty(sLiveInput1) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sLiveInput1, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("1")
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' The number and each device name are both trimmed and lower-cased before the match, and the
    ''' first matching entry in list order is returned; for example "2" against "Input 1", "Input 2"
    ''' gives "Input 2".
    ''' </summary>
    Private Function picLive_GetDeviceNameFromAvailableInputs(ByVal sNumber As String) As String

        Dim sItemx As String = ""

        If Not glob_OutputSettings Is Nothing Then   'just checking to make sure we can check
            If Not glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then    'just checking to make sure we can check
                If glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                    For Each sItemx In glob_OutputSettings.lstAvailableInputDeviceNames
                        If sItemx.Trim.ToLower.Contains(sNumber.Trim.ToLower) Then
                            Return sItemx
                        End If
                    Next

                End If
            End If
        End If
        ' When nothing matches, or the list is missing or has no entries, an empty string is
        ' returned.
        Return ""
    End Function

    ''' <summary>
    ''' Opens the live device that Switcher_SelectedInput names, or shows black or colour bars for
    ''' BLK/CLR and input 1 when nothing is selected yet.
    ''' </summary>
    Private Sub picLive_PGM_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLive_PGM.MouseUp

        '-----------------------------------------
        _LiveSource = Live_Sources.PGM
        '-----------------------------------------

        If frmUI.aborting Then Exit Sub
        ' A stored device name is opened directly. BLK, CLR or no selection go through
        ' SwitchLiveInput.
        Dim sSel As String = glob_BlackmagicSetings.Switcher_SelectedInput
        If sSel = "" Then
            ' With no selection, input 1 is switched with the default Cut transition, while BLK
            ' and CLR crossfade.
            SwitchLiveInput("1")
        ElseIf sSel = "BLK" OrElse sSel = "CLR" Then
            SwitchLiveInput(sSel, "Crossfade")
        Else
            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sSel, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
        End If
        ' The PGM box is highlighted whatever the outcome of the switch above.
        SetpicLiveBGImages("PGM")

    End Sub

    ''' <summary>
    ''' Exactly one box gets its green image and the other four get white ones. Matching is
    ''' case-insensitive, so "pgm" works, and any other value such as "5" leaves all the images as
    ''' they are.
    ''' </summary>
    Private Sub SetpicLiveBGImages(ByVal sSelectedInput As String)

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


            Case Else
                'Ignore
        End Select


    End Sub


    ''' <summary>
    ''' Rebuilds a media path under the clip directory from the file's name alone, in a subfolder
    ''' chosen by extension. If that file exists, the new path is written back through the ByRef
    ''' argument and True is returned; otherwise False is returned and the argument is left
    ''' unchanged. For example, ...\intro.tmp becomes ClipDirectory() &amp; "Templates\intro.tmp".
    ''' </summary>
    Private Function AvailableInCurrentMediaDir(ByRef sMediaPathRef As String) As Boolean
        'See if can fix path

        If String.IsNullOrEmpty(sMediaPathRef) = True Then
            ' A null argument comes back as an empty string, not Nothing.
            sMediaPathRef = ""
            Return False
        End If

        Dim testReferencedFi As FileInfo = Nothing
        Try
            ' A path that FileInfo rejects ends the method with False, leaving the argument as
            ' given.
            testReferencedFi = New FileInfo(sMediaPathRef)
        Catch ex As Exception
            testReferencedFi = Nothing  'If that dont work dont proceed
        End Try
        If testReferencedFi Is Nothing Then Return False

        Dim sExt As String = String.Empty
        Try

            sExt = testReferencedFi.Extension

        Catch ex As Exception

            sExt = String.Empty
        End Try

        ' The extension is compared upper-cased and without its dot, so ".Mp3" matches "MP3", and
        ' a name with no extension goes to Case Else.
        Select Case sExt.ToUpper.TrimStart("."c)
            Case "TMP"
                'Try changing back to template directory
                Dim sNewClipObjectFullPathConverted As String = glob_ProgramSettings.ClipDirectory() & "Templates\" & testReferencedFi.Name

                If File.Exists(sNewClipObjectFullPathConverted) = True Then
                    sMediaPathRef = sNewClipObjectFullPathConverted
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return True
                Else
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return False
                End If

            ' MP3 and WAV files share the Audio subfolder.
            Case "MP3", "WAV"
                'Try changing back to audio folder
                Dim sNewClipObjectFullPathConverted As String = glob_ProgramSettings.ClipDirectory() & "Audio\" & testReferencedFi.Name

                If File.Exists(sNewClipObjectFullPathConverted) = True Then
                    sMediaPathRef = sNewClipObjectFullPathConverted
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return True
                Else
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return False
                End If


            Case "PLY"
                'Try changing back to playlist folder
                Dim sNewClipObjectFullPathConverted As String = glob_ProgramSettings.ClipDirectory() & "PlayLists\" & testReferencedFi.Name

                If File.Exists(sNewClipObjectFullPathConverted) = True Then
                    sMediaPathRef = sNewClipObjectFullPathConverted
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return True
                Else
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return False
                End If

            Case "BTN"
                'Try changing back to button pages folder
                Dim sNewClipObjectFullPathConverted As String = glob_ProgramSettings.ClipDirectory() & "ButtonPages\" & testReferencedFi.Name

                If File.Exists(sNewClipObjectFullPathConverted) = True Then
                    sMediaPathRef = sNewClipObjectFullPathConverted
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return True
                Else
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return False
                End If


            ' Every other extension, and files with none, are looked for directly in the clip
            ' directory with no subfolder.
            Case Else

                'Try changing back to clip folder
                Dim sNewClipObjectFullPathConverted As String = glob_ProgramSettings.ClipDirectory() & testReferencedFi.Name

                If File.Exists(sNewClipObjectFullPathConverted) = True Then
                    sMediaPathRef = sNewClipObjectFullPathConverted
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return True
                Else
                    testReferencedFi = Nothing
                    sExt = Nothing
                    Return False
                End If

        End Select

    End Function

End Class
