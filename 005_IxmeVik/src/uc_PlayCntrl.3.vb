' Drives the live-input layer of the play control. It shows and highlights the input buttons,
' turns the live layer on and off, and switches it between numbered capture devices, a black frame
' and a colour-bar image. Control enters from the LEDLive click, the numbered button mouse-ups and
' the PGM button. These lead into ToggleLiveOnOff, SwitchLiveInput and openVideoDevice2 calls on
' frmUI.mvp against this control's _3DIndex and the LIVE layer. The shared state is _LiveSource,
' LEDLive.On, lblLiveSrcDesc.Text and glob_BlackmagicSetings.Switcher_SelectedInput.
' SwitchLiveInput acts only when _LiveSource is PGM and LEDLive is already on, so callers must set
' the LED first.
Imports IxmeVik.modGlobals
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

#Region "FUNCTIONS"

    ''' <summary>
    ''' Returns an empty string while frmUI.aborting is set; otherwise frmUI.mvp gives the name of
    ''' the clip queued next on LayerIndex of this control's _3DIndex.
    ''' </summary>
    Public Function GetNextClipFileName(LayerIndex As Int16) As String
        If frmUI.aborting Then Return String.Empty

        Return frmUI.mvp.getNextClipFileName(_3DIndex, LayerIndex)
    End Function

    ''' <summary>
    ''' Same abort guard as GetNextClipFileName, but returns the clip currently on the layer rather
    ''' than the one queued next.
    ''' </summary>
    Public Function GetCurrentClipFileName(LayerIndex As Int16) As String
        If frmUI.aborting Then Return String.Empty

        Return frmUI.mvp.getClipFileName(_3DIndex, LayerIndex)
    End Function

#End Region

    ''' <summary>
    ''' Setting this opens no device by itself. The button handlers assign _LiveSource and then open
    ''' the device themselves, and ToggleLiveOnOff and SwitchLiveInput read it to decide what to do.
    ''' </summary>
    Public Property LiveInput_Source() As Live_Sources
        Get
            Return _LiveSource
        End Get
        Set(ByVal value As Live_Sources)
            _LiveSource = value
        End Set
    End Property

    ''' <summary>
    ''' SwitchLiveInput calls this after a successful switch, with text such as "Black", "Color
    ''' Bars" or the device name. The label text matters elsewhere: while it is empty,
    ''' ToggleLiveOnOff will not turn live on.
    ''' </summary>
    Public Sub SetLiveDesc(ByVal sSRC As String, bCaptureState As Boolean)

        lblLiveSrcDesc.Text = sSRC
        LEDLive.On = bCaptureState
        LEDLive.Update()
        ' The highlight moves to PGM whatever sSRC holds, so a numbered-button highlight is
        ' replaced here.
        SetpicLiveBGImages("PGM")

        ' Button visibility follows the capture state just written to the LED, not the incoming
        ' value.
        getPicLiveInputButtonsVisible(LEDLive.On)

    End Sub

    ''' <summary>
    ''' When hiding, all five buttons go. When showing, nothing is hidden first, so buttons shown
    ''' earlier stay visible. Buttons are shown only when a card is installed and some device is
    ''' inline. If glob_OutputSettings is Nothing the sub exits without the Refresh.
    ''' </summary>
    Private Sub getPicLiveInputButtonsVisible(bVisible As Boolean)
        If glob_OutputSettings Is Nothing Then Exit Sub
        If bVisible Then
            If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                Dim bShown As Boolean = False
                'SHOW PGM AND SET BUTTONS TO SDI INLINE ONLY
                If glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    ' The first inline SDI sets bShown directly; the later ones combine with it.
                    bShown = picLive_ShowByDeviceName(glob_OutputSettings.SDI_1.Input_DeviceName)
                End If
                If glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    ' Or evaluates both sides, so each inline SDI still gets its button shown even
                    ' after bShown is already True.
                    bShown = picLive_ShowByDeviceName(glob_OutputSettings.SDI_2.Input_DeviceName) Or bShown
                End If
                If glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    bShown = picLive_ShowByDeviceName(glob_OutputSettings.SDI_3.Input_DeviceName) Or bShown
                End If
                If glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                    bShown = picLive_ShowByDeviceName(glob_OutputSettings.SDI_4.Input_DeviceName) Or bShown
                End If
                ' bShown collects the result of each inline SDI in turn. PGM appears when any
                ' inline SDI checked matched a button.
                If bShown Then
                    ' picLive_PGM is never hidden on this path; only the False branch below hides
                    ' it.
                    picLive_PGM.Visible = True
                End If
            End If
        Else
            'HIDE ALL BUTTONS
            picLive_1.Visible = False
            picLive_2.Visible = False
            picLive_3.Visible = False
            picLive_4.Visible = False
            picLive_PGM.Visible = False
        End If
        ' Forces an immediate repaint so the visibility changes appear before the player calls
        ' that follow in ToggleLiveOnOff.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Picks the button by testing the trimmed lowercase device name for "1", "2", "3", then "4",
    ''' and the first hit wins. For example, "Input 2" shows picLive_2 and returns True. A name with
    ''' both "1" and "3" shows only picLive_1. A name with none of these digits shows nothing and
    ''' returns False.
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
        End If
        Return False
    End Function

    Private Sub LEDLive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LEDLive.Click
        ' Locked only blocks the LED click; ToggleLiveOnOff itself is public and does not check
        ' Locked.
        If Locked Then Exit Sub
        ToggleLiveOnOff()
    End Sub

    ''' <summary>
    ''' Flips the live layer. When the LED is on, it turns off by crossfading to a blank bitmap.
    ''' When the LED is off and a source description exists, it opens a device chosen from
    ''' _LiveSource, or the first listed device when no card is inline. Buttons are updated before
    ''' any player call, so they change even if an abort stops the rest.
    ''' </summary>
    Public Sub ToggleLiveOnOff()

        Dim bShowLive As Boolean
        If LEDLive.On = True Then
            bShowLive = False
        ElseIf LEDLive.On = False And Not lblLiveSrcDesc.Text = "" Then
            bShowLive = True
        End If
        getPicLiveInputButtonsVisible(bShowLive)

        If bShowLive = False Then
            ' frmUI.aborting is checked again before each player call, so no further calls go out
            ' once it is set.
            If frmUI.aborting Then Exit Sub

            'SET TRANSITION FOR FADE
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, "Crossfade", 0.3)
            If frmUI.aborting Then Exit Sub

            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0, 0, 0)
            'FADE LAYER 1 TO BLACK
            Dim bmp As Bitmap = Nothing
            ' A freshly created 5x5 32bpp ARGB bitmap becomes the next clip on the LIVE layer, and
            ' the crossfade above carries the layer to it.
            bmp = New Bitmap(5, 5, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            If bmp IsNot Nothing Then
                Dim bmpptr As IntPtr = IntPtr.Zero
                Try
                    ' Exceptions from the pointer conversion or from setNextBitmap are caught and
                    ' dropped, and the LED is still turned off below.
                    GetPointerFromBMP(bmpptr, bmp)
                    If Not bmpptr = IntPtr.Zero Then
                        ' setNextBitmap is called only when GetPointerFromBMP produced a non-zero
                        ' pointer.
                        frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, bmpptr.ToInt64)
                    End If
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        Dim s As String = ex.Message
                    End If
                End Try
                ' CleanupBitmapPointer runs whether or not a pointer was obtained, and it runs
                ' before the bitmap is disposed.
                CleanupBitmapPointer(bmpptr)
            Else
                If frmUI.aborting Then Exit Sub
                frmUI.mvp.closeClip(_3DIndex, _3DLayers.LIVE)
            End If
            bmp.Dispose()
            bmp = Nothing
            ' The LED goes off whatever the player calls returned.
            LEDLive.On = False
        ElseIf bShowLive = True And Not lblLiveSrcDesc.Text = "" Then

            If frmUI.aborting Then Exit Sub
            'SET TRANSITION FOR FADE
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, "Crossfade", 0.3)
            If frmUI.aborting Then Exit Sub

            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0, 0, 0)
            ' With a card and an inline device, the source comes from _LiveSource; otherwise the
            ' first entry of lstAvailableInputDeviceNames is opened.
            If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                Select Case _LiveSource

                    ' Inputs 1 to 4 look up the first device whose name contains the digit. An
                    ' empty result opens nothing, yet the LED is still set on after the Select.
                    Case Live_Sources.Input1
                        If frmUI.aborting Then Exit Sub
                        Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("1")
                        If Not String.IsNullOrEmpty(inputDevice) Then frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input2
                        If frmUI.aborting Then Exit Sub
                        Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("2")
                        If Not String.IsNullOrEmpty(inputDevice) Then frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input3
                        If frmUI.aborting Then Exit Sub
                        Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("3")
                        If Not String.IsNullOrEmpty(inputDevice) Then frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input4
                        If frmUI.aborting Then Exit Sub
                        Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("4")
                        If Not String.IsNullOrEmpty(inputDevice) Then frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.PGM
                        ' The LED must be on before SwitchLiveInput is called, because
                        ' SwitchLiveInput exits while LEDLive is off.
                        LEDLive.On = True

                        If Not glob_BlackmagicSetings.Switcher_SelectedInput = "" Then
                            ' Select Case compares the stored selection with each SDI name in
                            ' order and takes the first equal one. The switch happens only if that
                            ' SDI is inline and its name is not blank.
                            Select Case glob_BlackmagicSetings.Switcher_SelectedInput
                                Case glob_OutputSettings.SDI_1.Input_DeviceName
                                    If glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                                        If Not glob_OutputSettings.SDI_1.Input_DeviceName.Trim = "" Then
                                            ' A digit is passed rather than the stored name, so
                                            ' SwitchLiveInput picks the first available device
                                            ' whose name contains that digit.
                                            SwitchLiveInput("1", "Crossfade")
                                        End If
                                    End If
                                Case glob_OutputSettings.SDI_2.Input_DeviceName
                                    If glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                                        If Not glob_OutputSettings.SDI_2.Input_DeviceName.Trim = "" Then
                                            SwitchLiveInput("2", "Crossfade")
                                        End If
                                    End If
                                Case glob_OutputSettings.SDI_3.Input_DeviceName
                                    If glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                                        If Not glob_OutputSettings.SDI_3.Input_DeviceName.Trim = "" Then
                                            SwitchLiveInput("3", "Crossfade")
                                        End If
                                    End If
                                Case glob_OutputSettings.SDI_4.Input_DeviceName
                                    If glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.Inline Then
                                        If Not glob_OutputSettings.SDI_4.Input_DeviceName.Trim = "" Then
                                            SwitchLiveInput("4", "Crossfade")
                                        End If
                                    End If
                                ' The stored markers "BLK" and "CLR" map to the black and
                                ' colour-bar channels 5 and 6.
                                Case "BLK"
                                    SwitchLiveInput("5", "Crossfade")
                                Case "CLR"
                                    SwitchLiveInput("6", "Crossfade")
                            End Select
                        Else
                            ' With no stored selection, channel 1 is taken with a hard Cut instead
                            ' of a crossfade.
                            SwitchLiveInput("1", "Cut")
                        End If

                End Select
                ' The LED is set on after the Select, even when no device was found or opened.
                LEDLive.On = True
            Else
                If frmUI.aborting Then Exit Sub
                ' The fallback needs a non-empty list whose first entry is not blank. Otherwise
                ' nothing opens and the LED stays off.
                If glob_OutputSettings.lstAvailableInputDeviceNames IsNot Nothing AndAlso _
                    glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 AndAlso _
                    Not glob_OutputSettings.lstAvailableInputDeviceNames(0) = "" Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_OutputSettings.lstAvailableInputDeviceNames(0), Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    LEDLive.On = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only acts when switcher mode is supported, _LiveSource is PGM and the LED is on. "CLR" and
    ''' "BLK", trimmed and in any case, become "6" and "5". Text that is not numeric does nothing.
    ''' Channels 5 and 6 load an image from the application folder; other numbers open a matching
    ''' capture device. On success the selection is stored and the label updated. Example:
    ''' SwitchLiveInput(" clr ") becomes "6", loads SMPTE_Color_Bars.bmp, stores "CLR" and shows
    ''' "Color Bars".
    ''' </summary>
    Public Sub SwitchLiveInput(ByVal sInputChannel As String, Optional ByVal sTransitionName As String = "Cut")

        If Not SwitcherModeSupported Then Exit Sub
        'Exit unless in PGM mode
        If Not _LiveSource = Live_Sources.PGM Then Exit Sub
        'If Live is NOT ON, do not activate live sources
        If Not LEDLive.On Then Exit Sub

        'If CLR (Color Bars) translate to 6
        If sInputChannel.Trim.ToUpper = "CLR" Then
            sInputChannel = "6"
        End If

        'If BLK (Black) translate to 5
        If sInputChannel.Trim.ToUpper = "BLK" Then
            sInputChannel = "5"
        End If

        If Not sInputChannel.Trim = "" Then
            Dim bTopIsPicture As Boolean = False
            ' IsNumeric must pass before CInt below, which would throw on text such as "PGM".
            If IsNumeric(sInputChannel.Trim) Then
                If frmUI.aborting Then Exit Sub
                ' Failed transition, curve or resize calls are logged but do not stop the switch.
                If Not frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, sTransitionName, 0.3) Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipTransition Returned FALSE", True)
                If frmUI.aborting Then Exit Sub
                If Not frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0, 0, 0) Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipEasingCurve Returned FALSE", True)
                ' Displays(_3DIndex).bStretchLive chooses Stretch or ZoomAndCrop. The mode is
                ' applied through both setNextClipResizeOption and setClipResizeOption, so the
                ' incoming and current live clips use the same mode.
                If Displays(_3DIndex).bStretchLive Then
                    If frmUI.aborting Then Exit Sub
                    If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._Stretch, 1) Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipResizeOption Returned FALSE", True)
                    If frmUI.aborting Then Exit Sub
                    If Not frmUI.mvp.setClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._Stretch, 1) Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setClipResizeOption Returned FALSE", True)
                Else
                    If frmUI.aborting Then Exit Sub
                    If Not frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1) Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setNextClipResizeOption Returned FALSE", True)
                    If frmUI.aborting Then Exit Sub
                    If Not frmUI.mvp.setClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1) Then LOG.AddMSG("ucPlayCntrl->SwitchLiveInput setClipResizeOption Returned FALSE", True)
                End If


                Select Case CInt(sInputChannel)
                    Case 5
                        'BLACK
                        If frmUI.aborting Then Exit Sub
                        ' The path is the application folder with a trailing backslash ensured. If
                        ' the file is missing, nothing is switched and the stored selection stays
                        ' as it was.
                        Dim sPath As String = My.Application.Info.DirectoryPath
                        If Not sPath.EndsWith("\") Then sPath &= "\"
                        sPath &= "switcher_black.bmp"
                        If glob_FileExists(sPath) Then
                            Dim layerptr As IntPtr = IntPtr.Zero
                            Dim imgOriginal As System.Drawing.Image
                            ' The loaded image is copied into a new Bitmap. A failed copy or a
                            ' failed pointer conversion skips setNextBitmap, leaving bTopIsPicture
                            ' False.
                            imgOriginal = SafeImageFromFile(sPath)
                            If Not imgOriginal Is Nothing Then
                                Dim bmpImage As Bitmap = Nothing
                                Try
                                    bmpImage = New Bitmap(imgOriginal)
                                Catch ex As Exception
                                    bmpImage = Nothing
                                End Try
                                If bmpImage IsNot Nothing Then
                                    Try
                                        GetPointerFromBMP(layerptr, bmpImage)
                                    Catch ex As Exception
                                        layerptr = IntPtr.Zero
                                    End Try
                                    If Not layerptr = IntPtr.Zero Then
                                        Try
                                            bTopIsPicture = frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, layerptr.ToInt64)
                                        Catch ex As Exception
                                            bTopIsPicture = False
                                        End Try
                                    End If
                                    ' Cleanup order is the pointer, then the bitmap copy, then the
                                    ' loaded original.
                                    CleanupBitmapPointer(layerptr)
                                    bmpImage.Dispose()
                                    bmpImage = Nothing
                                End If
                                imgOriginal.Dispose()
                                imgOriginal = Nothing
                            End If
                            ' Only a successful setNextBitmap records "BLK" and updates the label.
                            ' A failure falls through to End Sub with no log entry.
                            If bTopIsPicture Then
                                glob_BlackmagicSetings.Switcher_SelectedInput = "BLK"
                                SetLiveDesc("Black", True)
                                Exit Sub
                            End If
                        End If
                    Case 6
                        'COLOR BARS
                        If frmUI.aborting Then Exit Sub
                        ' Same steps as channel 5 but with the colour-bar file and the marker
                        ' "CLR".
                        Dim sPath As String = My.Application.Info.DirectoryPath
                        If Not sPath.EndsWith("\") Then sPath &= "\"
                        sPath &= "SMPTE_Color_Bars.bmp"
                        If glob_FileExists(sPath) Then
                            Dim layerptr As IntPtr = IntPtr.Zero
                            Dim imgOriginal As System.Drawing.Image
                            imgOriginal = SafeImageFromFile(sPath)
                            If Not imgOriginal Is Nothing Then
                                Dim bmpImage As Bitmap = Nothing
                                Try
                                    bmpImage = New Bitmap(imgOriginal)
                                Catch ex As Exception
                                    bmpImage = Nothing
                                End Try
                                If bmpImage IsNot Nothing Then
                                    Try
                                        GetPointerFromBMP(layerptr, bmpImage)
                                    Catch ex As Exception
                                        layerptr = IntPtr.Zero
                                    End Try
                                    If Not layerptr = IntPtr.Zero Then
                                        Try
                                            bTopIsPicture = frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, layerptr.ToInt64)
                                        Catch ex As Exception
                                            bTopIsPicture = False
                                        End Try
                                    End If
                                    CleanupBitmapPointer(layerptr)
                                    bmpImage.Dispose()
                                    bmpImage = Nothing
                                End If
                                imgOriginal.Dispose()
                                imgOriginal = Nothing
                            End If
                            If bTopIsPicture Then
                                glob_BlackmagicSetings.Switcher_SelectedInput = "CLR"
                                SetLiveDesc("Color Bars", True)
                                Exit Sub
                            End If
                        End If

                    ' Any other number takes the first device whose trimmed lowercase name
                    ' contains the channel text. For example, channel "2" with the list {"Input
                    ' 1", "Input 2"} picks "Input 2".
                    Case Else
                        If frmUI.aborting Then Exit Sub
                        'Crashes if the card is not present.
                        If glob_OutputSettings IsNot Nothing AndAlso _
                            glob_OutputSettings.lstAvailableInputDeviceNames IsNot Nothing AndAlso _
                            glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                            Dim inputDevice As String = ""
                            Dim bFound As Boolean = False
                            ' For Each reuses inputDevice, which keeps the last item when nothing
                            ' matches. That is why bFound, not the variable, decides whether to
                            ' open it.
                            For Each inputDevice In glob_OutputSettings.lstAvailableInputDeviceNames
                                If inputDevice.Trim.ToLower.Contains(sInputChannel.Trim.ToLower) Then
                                    bFound = True
                                    Exit For
                                End If
                            Next

                            If bFound = True And inputDevice.Trim <> "" Then
                                'SWITCH TO PGM INPUT FEED
                                Try
                                    ' The result of openVideoDevice2 decides success. An exception
                                    ' is logged and counted as a failure.
                                    bTopIsPicture = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                                Catch ex As Exception
                                    bTopIsPicture = False
                                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                                        LOG.AddMSG("ucPlayCntrl:SwitchLiveInput -> " & ex.Message, True)
                                    End If
                                End Try

                                If bTopIsPicture Then
                                    ' The real device name is stored here. ToggleLiveOnOff later
                                    ' compares it with the SDI names, and picLive_PGM_MouseUp
                                    ' opens it directly.
                                    glob_BlackmagicSetings.Switcher_SelectedInput = inputDevice
                                    SetLiveDesc(inputDevice, True)
                                    Exit Sub
                                Else
                                    LOG.AddMSG("ucPLayCntrl->SwitchLiveInput openVideoDevice2 Returned FALSE", True)
                                End If
                            End If
                        End If

                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves all four numbered buttons, choosing by the digit in the control name, tested 4, 3, 2,
    ''' 1. _LiveSource changes even when no device matches, but the highlight changes only when one
    ''' does. Neither the LED state nor frmUI.aborting is checked here.
    ''' </summary>
    Private Sub picLive_4_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_1.MouseUp, picLive_2.MouseUp, _
        picLive_3.MouseUp, picLive_4.MouseUp
        Dim picBox As System.Windows.Forms.PictureBox = Nothing
        Try
            ' A sender that is not a PictureBox is caught and leaves picBox Nothing, so the
            ' handler does nothing.
            picBox = CType(sender, System.Windows.Forms.PictureBox)
        Catch ex As Exception
            picBox = Nothing
        End Try

        If Not picBox Is Nothing Then
            If picBox.Name.Trim.ToLower.Contains("4") Then
                _LiveSource = Live_Sources.Input4
                Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("4")
                If Not String.IsNullOrEmpty(inputDevice) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("4")
                End If
            ElseIf picBox.Name.Trim.ToLower.Contains("3") Then
                _LiveSource = Live_Sources.Input3
                Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("3")
                If Not String.IsNullOrEmpty(inputDevice) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("3")
                End If
            ElseIf picBox.Name.Trim.ToLower.Contains("2") Then
                _LiveSource = Live_Sources.Input2
                Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("2")
                If Not String.IsNullOrEmpty(inputDevice) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("2")
                End If
            ElseIf picBox.Name.Trim.ToLower.Contains("1") Then
                _LiveSource = Live_Sources.Input1
                Dim inputDevice As String = picLive_GetDeviceNameFromAvailableInputs("1")
                If Not String.IsNullOrEmpty(inputDevice) Then
                    frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, inputDevice, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                    SetpicLiveBGImages("1")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first device whose trimmed lowercase name contains sNumber. It returns
    ''' String.Empty when the settings or list are Nothing, when the list is empty, or when nothing
    ''' matches.
    ''' </summary>
    Private Function picLive_GetDeviceNameFromAvailableInputs(ByVal sNumber As String) As String
        Dim inputDevice As String = ""
        If Not glob_OutputSettings Is Nothing Then
            If Not glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then
                If glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                    For Each inputDevice In glob_OutputSettings.lstAvailableInputDeviceNames
                        If inputDevice.Trim.ToLower.Contains(sNumber.Trim.ToLower) Then
                            Return inputDevice
                        End If
                    Next
                End If
            End If
        End If
        Return String.Empty
    End Function

    Private Sub picLive_PGM_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_PGM.MouseUp
        ' PGM is recorded before the abort check, so the source changes even when the rest is
        ' skipped.
        _LiveSource = Live_Sources.PGM
        If frmUI.aborting Then Exit Sub
        ' A stored device name is opened directly. BLK, CLR or no selection go through
        ' SwitchLiveInput.
        Dim sSel As String = glob_BlackmagicSetings.Switcher_SelectedInput
        If sSel = "" Then
            ' The SwitchLiveInput calls only take effect while LEDLive is on; the direct
            ' openVideoDevice2 path below does not check it.
            SwitchLiveInput("1", "Cut")
        ElseIf sSel = "BLK" OrElse sSel = "CLR" Then
            SwitchLiveInput(sSel, "Crossfade")
        Else
            frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sSel, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
        End If
        ' The PGM highlight is set whichever path ran and whether or not it succeeded.
        SetpicLiveBGImages("PGM")
    End Sub

    ''' <summary>
    ''' Exactly one of the five buttons gets its green image. ToUpper lets "pgm" match, and any
    ''' other value leaves all images unchanged.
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
    ''' Sets the layer from FI and bPlayOnBGLayer: ".TMP" gives 4 on the background layer and 6
    ''' otherwise, and any other FI gives 2 and 7. The comparison is exact and case-sensitive, so
    ''' ".tmp" takes the second pair. myCO is ByRef, so the Layer set here reaches the caller's
    ''' variable.
    ''' </summary>
    Private Sub SetupClipOption_Layer(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String,
        ByVal bPlayOnBGLayer As Boolean)
        If FI = ".TMP" Then
            If bPlayOnBGLayer Then
                myCO.Layer = 4
            Else
                myCO.Layer = 6
            End If
        Else
            If bPlayOnBGLayer Then
                myCO.Layer = 2
            Else
                myCO.Layer = 7
            End If
        End If
    End Sub

End Class
