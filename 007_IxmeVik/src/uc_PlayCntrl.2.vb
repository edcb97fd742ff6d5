' Drives the live layer of one display through frmUI.mvp: it turns live on or off, picks one of
' four capture inputs or the program (PGM) selection, and switches the program feed between
' inputs, a black still and a colour-bar still, keeping the input buttons' highlight in step.
' _LiveSource, LEDLive.On and glob_BlackmagicSetings.Switcher_SelectedInput are the shared state.
' ToggleLiveOnOff sets the LED before it calls SwitchLiveInput, which acts only in PGM mode with
' the LED on. The rest resolves media paths against the clip directory and fills a clip-option
' record, where SetupClipOption_Layer must run before SetupClipOption_PlaylistStop.
Imports System.IO
Imports Bulb

Partial Public Class uc_PlayCntrl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Works out the wanted state from the LED. If the LED is off and there is no source
    ''' description, bWantOn stays False, so the turn-off path runs again and re-blanks the layer.
    ''' </summary>
    Public Sub ToggleLiveOnOff()
        'toggle live on and off -- turns on the logo that normally hangs out over the top of live when live is off
        Dim bWantOn As Boolean
        ' LEDLive.On is the only record of whether live is showing; the other methods read it
        ' rather than asking the player.
        If LEDLive.On Then
            'already on, turn it off
            bWantOn = False
        Else
            'already off, turn it on - but only if we have a live source
            If LEDLive.On = False And Not lblLiveSrcDesc.Text = "" Then
                bWantOn = True
            End If
        End If

        ' Runs before any aborting() check, so the button visibility follows bWantOn even if a
        ' later abort exits early.
        getPicLiveInputButtonsVisible(bWantOn)

        ' Turn-off path. The transition and easing are queued first because they apply to the next
        ' clip set on the LIVE layer, here the blank bitmap, so live fades out over 0.3 rather
        ' than cutting.
        If bWantOn = False _
            Then

            If frmUI.aborting() Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, "Crossfade", 0.3)
            If frmUI.aborting() Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)

            ' A new 5x5 bitmap is used as an empty picture to replace the live feed on the layer.
            Dim b As Bitmap = New Bitmap(5, 5, Imaging.PixelFormat.Format32bppArgb)
            If b IsNot Nothing Then
                Dim bitmapPtr As IntPtr = IntPtr.Zero
                ' GetHbitmap makes a separate GDI bitmap, so the handle stays valid for the player
                ' after the managed Bitmap is disposed below.
                bitmapPtr = b.GetHbitmap
                If frmUI.aborting() Then Exit Sub
                frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, bitmapPtr)
            Else
                If frmUI.aborting() Then Exit Sub
                frmUI.mvp.closeClip(_3DIndex, _3DLayers.LIVE)
            End If

            ' Only the managed bitmap is released here; the GDI handle passed to the player is not
            ' released in this method.
            b.Dispose()
            b = Nothing

            ' The LED is cleared only after the player calls, so an abort above leaves it showing
            ' on.
            LEDLive.On = False

            Exit Sub
        End If
        'we want to turn live on....
        If bWantOn = True And Not lblLiveSrcDesc.Text = "" Then
            ' Set before the player calls because SwitchLiveInput, reached from the PGM branch
            ' below, does nothing unless LEDLive.On is already True.
            LEDLive.On = True

            If frmUI.aborting() Then Exit Sub
            frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, "Crossfade", 0.3)
            If frmUI.aborting() Then Exit Sub
            frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)

            ' Switcher mode needs both support and the enable flag; otherwise the else branch
            ' below always opens input 1 whatever _LiveSource says.
            If glob_BlackmagicSetings.IsSwitcherModeSupported And glob_BlackmagicSetings.EnableSwitcherMode Then
                '... put the FG live layer into proper switcher mode state.....
                '------------------------ see what live source input is active and make sure its valid and has a clip in the FG layer...if all is good push the input in the FG layer....
                Select Case _LiveSource

                    ' A fixed input reopens its device name from the switcher settings straight
                    ' into the LIVE layer with the display's deinterlace flag.
                    Case Live_Sources.Input1
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input1, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input2
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input2, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input3
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input3, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    Case Live_Sources.Input4
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input4, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

                    ' PGM maps the remembered device name back to a channel for SwitchLiveInput.
                    ' For example, a stored name equal to Switcher_Input3 becomes "3", and "BLK"
                    ' becomes "5". A stored value that matches none of the cases reopens nothing.
                    Case Live_Sources.PGM
                        If glob_BlackmagicSetings.Switcher_SelectedInput <> "" Then
                            'make sure it goes back to the selected input .....
                            Select Case glob_BlackmagicSetings.Switcher_SelectedInput
                                ' Select Case takes the first match, so if two inputs share a
                                ' device name the lower-numbered one wins.
                                Case glob_BlackmagicSetings.Switcher_Input1
                                    SwitchLiveInput("1", "Crossfade")
                                Case glob_BlackmagicSetings.Switcher_Input2
                                    SwitchLiveInput("2", "Crossfade")
                                Case glob_BlackmagicSetings.Switcher_Input3
                                    SwitchLiveInput("3", "Crossfade")
                                Case glob_BlackmagicSetings.Switcher_Input4
                                    SwitchLiveInput("4", "Crossfade")
                                Case "BLK"
                                    SwitchLiveInput("5", "Crossfade")
                                Case "CLR"
                                    SwitchLiveInput("6", "Crossfade")
                            End Select
                        Else
                            ' With no input chosen yet, program starts on input 1 with a hard cut
                            ' instead of a crossfade.
                            SwitchLiveInput("1", "Cut")
                        End If
                End Select

            Else
                '------ we want to play the live source into the FG live layer.....this is always done when NOT in Switcher mode....
                If frmUI.aborting() Then Exit Sub
                ' Outside switcher mode the live layer always carries input 1.
                frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input1, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Switches the program feed. It acts only when _LiveSource is PGM and the LED is on. The
    ''' channel must be "1" to "6", or "BLK"/"CLR", which are turned into "5"/"6". On success it
    ''' records the choice in Switcher_SelectedInput and updates the description; on failure the
    ''' previous choice stays.
    ''' </summary>
    Public Sub SwitchLiveInput(sInputChannel As String, Optional sTransitionName As String = "Cut")
        'used to manage live input selection - maybe this should be the main entry for playing live sources in the FG layer all the time....not just in switcher mode....
        If _LiveSource <> Live_Sources.PGM Then Exit Sub


        ' Trim and ToUpper let " clr " or "Blk" match as well.
        If sInputChannel.Trim().ToUpper() = "CLR" Then sInputChannel = "6"
        If sInputChannel.Trim().ToUpper() = "BLK" Then sInputChannel = "5"

        Dim bolSuccess As Boolean = False

        ' With the LED off the call is ignored, so callers that want the switch to show must turn
        ' live on first.
        If LEDLive.On Then
            If Not sInputChannel.Trim() = "" Then

                ' IsNumeric also accepts values such as "07" or "1.0". These pass this check and
                ' get the transition and resize settings, but match no case below, so no source is
                ' opened.
                If IsNumeric(sInputChannel.Trim()) = True Then
                    'setup the FG layer with proper shift offsets, Live Opacity, etc as specified in the Display Settings.......(a clip is assigned to the FG layer and this code handles it....)
                    'need to select an input for the FG clip.....
                    If frmUI.aborting() Then Exit Sub
                    ' The transition name is passed through as given: ToggleLiveOnOff and PGM
                    ' recall use "Crossfade", and the default and first-time PGM use "Cut".
                    frmUI.mvp.setNextClipTransition(_3DIndex, _3DLayers.LIVE, sTransitionName, 0.3)
                    If frmUI.aborting() Then Exit Sub
                    frmUI.mvp.setNextClipEasingCurve(_3DIndex, _3DLayers.LIVE, "Linear", 0.0, 0.0, 0.0)

                    ' Each resize option is set for both the next clip and the current clip, so
                    ' the clip already on the layer and the incoming one scale the same way.
                    If Displays(_3DIndex).bStretchLive Then
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.setClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)
                    Else
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.setNextClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)
                        If frmUI.aborting() Then Exit Sub
                        frmUI.mvp.setClipResizeOption(_3DIndex, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)
                    End If

                    Select Case sInputChannel.Trim().ToUpper()
                        Case "1"
                            If frmUI.aborting() Then Exit Sub
                            ' Only a True result from openVideoDevice2 updates the remembered
                            ' input and the description, so a failed open keeps the old selection
                            ' for later PGM recall.
                            bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input1, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                            If bolSuccess Then
                                glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input1
                                SetLiveDesc(glob_BlackmagicSetings.Switcher_SelectedInput, True)
                            End If
                        Case "2"
                            If frmUI.aborting() Then Exit Sub
                            bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input2, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                            If bolSuccess Then
                                glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input2
                                SetLiveDesc(glob_BlackmagicSetings.Switcher_SelectedInput, True)
                            End If
                        Case "3"
                            If frmUI.aborting() Then Exit Sub
                            bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input3, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                            If bolSuccess Then
                                glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input3
                                SetLiveDesc(glob_BlackmagicSetings.Switcher_SelectedInput, True)
                            End If
                        Case "4"
                            If frmUI.aborting() Then Exit Sub
                            bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input4, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
                            If bolSuccess Then
                                glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input4
                                SetLiveDesc(glob_BlackmagicSetings.Switcher_SelectedInput, True)
                            End If
                        ' Black is shown as a still image from the application folder; a trailing
                        ' backslash is added only if missing. For example, "C:\App" becomes
                        ' "C:\App\switcher_black.bmp".
                        Case "5" 'black bitmap
                            Dim strPathToImage As String = My.Application.Info.DirectoryPath
                            If strPathToImage.EndsWith("\") = False Then strPathToImage &= "\"
                            strPathToImage &= "switcher_black.bmp"
                            If System.IO.File.Exists(strPathToImage) = True Then

                                Dim bitmapPtr As IntPtr = IntPtr.Zero
                                Dim b As Bitmap = New Bitmap(strPathToImage)
                                ' The managed bitmap is disposed right after the handle is taken;
                                ' the player uses only the GDI handle, passed as a 64-bit integer.
                                bitmapPtr = b.GetHbitmap
                                b.Dispose()
                                b = Nothing

                                If frmUI.aborting() Then Exit Sub
                                bolSuccess = frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, bitmapPtr.ToInt64)
                                If bolSuccess = True Then
                                    ' "BLK" is stored instead of a device name, which is the
                                    ' marker ToggleLiveOnOff and picLive_PGM_MouseUp test to route
                                    ' back here.
                                    glob_BlackmagicSetings.Switcher_SelectedInput = "BLK"
                                    SetLiveDesc("Black", True)
                                End If

                            Else
                                ' A missing file is only logged: bolSuccess stays False and the
                                ' stored selection does not change.
                                LOG.AddMSG("Path to Black image could not be found", True)
                            End If

                        Case "6" 'colorbars

                            Dim strPathToImage As String = My.Application.Info.DirectoryPath
                            If strPathToImage.EndsWith("\") = False Then strPathToImage &= "\"
                            strPathToImage &= "SMPTE_Color_Bars.bmp"
                            If System.IO.File.Exists(strPathToImage) = True Then

                                Dim bitmapPtr As IntPtr = IntPtr.Zero
                                Dim b As Bitmap = New Bitmap(strPathToImage)
                                bitmapPtr = b.GetHbitmap
                                b.Dispose()
                                b = Nothing

                                If frmUI.aborting() Then Exit Sub
                                bolSuccess = frmUI.mvp.setNextBitmap(_3DIndex, _3DLayers.LIVE, bitmapPtr.ToInt64)
                                If bolSuccess = True Then
                                    ' "CLR" is the matching marker for colour bars, turned back
                                    ' into channel "6" on recall.
                                    glob_BlackmagicSetings.Switcher_SelectedInput = "CLR"
                                    SetLiveDesc("Color Bars", True)
                                End If
                            Else
                                LOG.AddMSG("Path to Colorbars image could not be found", True)
                            End If

                    End Select

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Picking a fixed input sets _LiveSource before opening, so later SwitchLiveInput calls are
    ''' ignored until PGM is picked again. The device is opened directly, since SwitchLiveInput
    ''' would reject a non-PGM source, and the LED is not checked here.
    ''' </summary>
    Private Sub picLive_1_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_1.MouseUp
        _LiveSource = Live_Sources.Input1

        Dim bolSuccess As Boolean = False

        If frmUI.aborting() Then Exit Sub
        bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input1, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

        ' The highlight is updated whatever bolSuccess holds, but it is skipped if aborting()
        ' exits above.
        SetpicLiveBGImages("1")

    End Sub

    ''' <summary>
    ''' Same as input 1 but with the Input2 device name and highlight.
    ''' </summary>
    Private Sub picLive_2_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_2.MouseUp
        _LiveSource = Live_Sources.Input2

        Dim bolSuccess As Boolean = False

        If frmUI.aborting() Then Exit Sub
        bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input2, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

        SetpicLiveBGImages("2")

    End Sub

    ''' <summary>
    ''' Same as input 1 but with the Input3 device name and highlight.
    ''' </summary>
    Private Sub picLive_3_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_3.MouseUp
        _LiveSource = Live_Sources.Input3

        Dim bolSuccess As Boolean = False

        If frmUI.aborting() Then Exit Sub
        bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input3, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

        SetpicLiveBGImages("3")

    End Sub

    ''' <summary>
    ''' Same as input 1 but with the Input4 device name and highlight.
    ''' </summary>
    Private Sub picLive_4_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_4.MouseUp
        _LiveSource = Live_Sources.Input4

        Dim bolSuccess As Boolean = False

        If frmUI.aborting() Then Exit Sub
        bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input4, Displays(_3DIndex).bDeInterlaceLive, 0, 0)

        SetpicLiveBGImages("4")

    End Sub

    ''' <summary>
    ''' _LiveSource is set to PGM first, because SwitchLiveInput returns at once for any other
    ''' source.
    ''' </summary>
    Private Sub picLive_PGM_MouseUp(sender As Object, e As MouseEventArgs) Handles picLive_PGM.MouseUp
        _LiveSource = Live_Sources.PGM

        Dim bolSuccess As Boolean = False

        If frmUI.aborting() Then Exit Sub
        ' Opens the device name SwitchLiveInput last stored in Switcher_SelectedInput. BLK, CLR or
        ' no selection go through SwitchLiveInput.
        Dim sSel As String = glob_BlackmagicSetings.Switcher_SelectedInput
        ' These SwitchLiveInput calls take effect only while the LED is on; the direct open below
        ' does not depend on it.
        If sSel = "" Then
            SwitchLiveInput("1", "Cut")
        ElseIf sSel = "BLK" OrElse sSel = "CLR" Then
            SwitchLiveInput(sSel, "Crossfade")
        Else
            ' A stored device name is reopened as is, without changing the transition or resize
            ' settings, and without updating Switcher_SelectedInput or the description.
            bolSuccess = frmUI.mvp.openVideoDevice2(_3DIndex, _3DLayers.LIVE, sSel, Displays(_3DIndex).bDeInterlaceLive, 0, 0)
        End If

        SetpicLiveBGImages("PGM")

    End Sub

    ''' <summary>
    ''' Shows the chosen button in green and every other button in white. Any value other than "1"
    ''' to "4" or "PGM" leaves all five images unchanged.
    ''' </summary>
    Private Sub SetpicLiveBGImages(sSelectedInput As String)
        Select Case sSelectedInput.ToUpper()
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
    ''' Looks for a missing file by name alone under glob_ProgramSettings.ClipDirectory. The folder
    ''' is chosen by the last three characters of the name, and on success the ByRef argument is
    ''' replaced with the found path. Empty or null input is set to "" and returns False. A name
    ''' shorter than three characters makes Substring throw.
    ''' </summary>
    Private Function AvailableInCurrentMediaDir(ByRef sMediaPathRef As String) As Boolean

        If String.IsNullOrEmpty(sMediaPathRef) = True Then
            sMediaPathRef = ""
            '-- nothing specified do nothing return false
            Return False
        End If

        ' Make a fileInfo object to more easily handle getting elements of the path......
        Dim myFI As FileInfo = New FileInfo(sMediaPathRef)
        ' get the file extension (last 3 characters of the name).....
        Dim myExtension As String = myFI.Name.Substring(myFI.Name.Length - 3)  'eg: mp3

        ' The "extension" is just the last three characters, uppercased. For example,
        ' "D:\old\intro.mp3" gives "MP3" and is looked for at ClipDirectory & "Audio\intro.mp3".
        ' "clip.mpeg" gives "PEG" and falls to the root of the clip directory.
        Select Case myExtension.ToUpper  '  EG:     MP3
            ' Paths are joined by plain string concatenation, so ClipDirectory must end with a
            ' separator for these lookups to resolve.
            Case "TMP"
                '------------------------------------------     Templates            
                If System.IO.File.Exists(glob_ProgramSettings.ClipDirectory & "Templates\" & myFI.Name) Then
                    sMediaPathRef = glob_ProgramSettings.ClipDirectory & "Templates\" & myFI.Name
                    myFI = Nothing
                    myExtension = Nothing
                    Return True
                End If
                '------------- no known location for template and graphics files.....return false
                myFI = Nothing
                myExtension = Nothing
                Return False
            ' MP3 and WAV share the Audio subfolder; every case returns False without changing
            ' sMediaPathRef when the file is not there.
            Case "MP3", "WAV"
                '------------------------------------------     audio
                If System.IO.File.Exists(glob_ProgramSettings.ClipDirectory & "Audio\" & myFI.Name) Then
                    sMediaPathRef = glob_ProgramSettings.ClipDirectory & "Audio\" & myFI.Name
                    myFI = Nothing
                    myExtension = Nothing
                    Return True
                End If
                '------------- no known location for audio files.....return false
                myFI = Nothing
                myExtension = Nothing
                Return False
            Case "PLY"
                '------------------------------------------     playlists
                If System.IO.File.Exists(glob_ProgramSettings.ClipDirectory & "PlayLists\" & myFI.Name) Then

                    sMediaPathRef = glob_ProgramSettings.ClipDirectory & "PlayLists\" & myFI.Name
                    myFI = Nothing
                    myExtension = Nothing
                    Return True
                End If
                '------------- no known location for playlist files.....return false
                myFI = Nothing
                myExtension = Nothing
                Return False
            Case "BTN"
                '------------------------------------------     buttonpages.....
                If System.IO.File.Exists(glob_ProgramSettings.ClipDirectory & "ButtonPages\" & myFI.Name) Then
                    sMediaPathRef = glob_ProgramSettings.ClipDirectory & "ButtonPages\" & myFI.Name
                    myFI = Nothing
                    myExtension = Nothing
                    Return True
                End If
                '------------- no known location for button page files.....return false
                myFI = Nothing
                myExtension = Nothing
                Return False
            ' Any other ending, video included, is looked for only at the top level of the clip
            ' directory, not in its subfolders.
            Case Else
                '------------------------------------------     everything else left in the ROOT ClipDirectory.....
                If System.IO.File.Exists(glob_ProgramSettings.ClipDirectory & myFI.Name) Then
                    sMediaPathRef = glob_ProgramSettings.ClipDirectory & myFI.Name
                    myFI = Nothing
                    myExtension = Nothing
                    Return True
                End If
                myFI = Nothing
                myExtension = Nothing
                Return False
        End Select

    End Function

    ''' <summary>
    ''' Returns the real extension of a media file, leading dot included (for example ".tmp" for
    ''' "x.tmp"), trying the clip directory when the given path does not exist. If it cannot be
    ''' found, a modal message box is shown and "" is returned. An empty input path skips the whole
    ''' body, so the function returns Nothing, not "".
    ''' </summary>
    Private Function GetFileExtention(ByVal sMediaPath As String) As String
        Dim sRet As String = ""
        If sMediaPath <> "" Then
            ' sMediaPath is ByVal here, so AvailableInCurrentMediaDir rewrites only this local
            ' copy, and the FileInfo below is built from the resolved path.
            If System.IO.File.Exists(sMediaPath) = False Then
                '------- if it does not exist, look for it in the current media directory ......
                If AvailableInCurrentMediaDir(sMediaPath) = False Then
                    '------------------------------------------------------  show some error message ....
                    Dim dia = New diaMsgBox("The media referenced by this button is MISSING!", "Missing Media", _
                                         True, True, False, True, _
                                         False, 1)
                    ' ShowDialog blocks until the message box is closed, owned by frmUI.
                    dia.ShowDialog(frmUI)
                    If dia IsNot Nothing Then dia.Dispose()
                    '------------------------------------------------------
                    Return sRet
                End If
            End If

            '---------------------------------------------------------------------
            Dim fiFile As FileInfo = New FileInfo(sMediaPath)
            If fiFile Is Nothing Then Return sRet
            ' A file without an extension returns "", the same value as the missing-file case, so
            ' callers cannot tell the two apart.
            If String.IsNullOrEmpty(fiFile.Extension) Then Return sRet
            sRet = fiFile.Extension

            Return sRet
        End If
    End Function

    ''' <summary>
    ''' Picks the player layer from the extension and the background flag: ".TMP" goes to 4 for
    ''' background or 6 otherwise, and any other extension goes to 2 or 7.
    ''' SetupClipOption_PlaylistStop depends on this layer.
    ''' </summary>
    Private Sub SetupClipOption_Layer(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String, ByVal bPlayOnBGLayer As Boolean)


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

    ''' <summary>
    ''' Clips started by a playlist never auto-close or rewind, and auto-start unless they are being
    ''' preloaded. Direct plays take the caller's flags, with AutoRewind following AutoClose. The
    ''' last two branches match, so PreLoadClip makes no difference outside a playlist.
    ''' </summary>
    Private Sub SetupClipOption_PlaylistOrPreload(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean, ByVal PreLoadClip As Boolean, ByVal bAutoStart As Boolean, ByVal AutoClose As Boolean)

        If bCalledByPlayList = True And PreLoadClip = False Then
            myCO.AutoStart = True
            myCO.AutoClose = False
            myCO.AutoRewind = False
        ElseIf bCalledByPlayList = True And PreLoadClip = True Then
            myCO.AutoStart = False
            myCO.AutoClose = False
            myCO.AutoRewind = False
        ElseIf bCalledByPlayList = False And PreLoadClip = True Then
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
        ElseIf bCalledByPlayList = False And PreLoadClip = False Then
            myCO.AutoStart = bAutoStart
            myCO.AutoClose = AutoClose
            myCO.AutoRewind = AutoClose
        End If

    End Sub

    ''' <summary>
    ''' Templates (".TMP") are never resized. Other clips map ResizeMethod 0 to Stretch, 6 to
    ''' ZoomAndCrop and 7 to AutoZoom. Values 1 to 5 and any others leave myCO.ResizeOption as the
    ''' caller set it, since it is passed ByRef. When the display forbids resizing, TileBestFit is
    ''' forced.
    ''' </summary>
    Private Sub SetupClipOption_ResizeOption(ByRef myCO As glob_mvPlay2_ClipOption, ByVal FI As String, Optional ResizeMethod As Integer = 0)
        If FI = ".TMP" Then
            myCO.ResizeOption = _ResizeOptions._NoResize
        Else
            If Displays(_3DIndex).bAllowBGResize Then

                Select Case ResizeMethod
                    '"None", "Stretch", "Auto", "Letterbox", "Tile", "ZoomAndCrop"
                    Case 0
                        myCO.ResizeOption = _ResizeOptions._Stretch
                    Case 6
                        myCO.ResizeOption = _ResizeOptions._ZoomAndCrop
                    Case 7
                        myCO.ResizeOption = _ResizeOptions._AutoZoom
                    Case 1, 2, 3, 4, 5
                        '----------------- resize method passed in.....
                    Case Else
                        '---------------- unhandled resize crap - leave it alone???
                End Select
            Else
                '----------- this normally should not ever occur!!!!!!!
                myCO.ResizeOption = _ResizeOptions._TileBestFit
            End If
        End If

    End Sub

    Private Sub SetupClipOption_PlaylistStop(ByRef myCO As glob_mvPlay2_ClipOption, ByVal bCalledByPlayList As Boolean)
        ' A direct play cancels the running playlist on its layer: 2 is BGV, 7 is FGV and 4 is
        ' BG_Bug. Layer 6 has no playlist here, and myCO.Layer must already be set by
        ' SetupClipOption_Layer.
        If Not bCalledByPlayList = True Then
            ' BGVPlaylist, FGVPlaylist and BG_BugPlaylist are cleared in the same order: cancel
            ' flag, mode off, items released. Only the one matching the layer is touched.
            If myCO.Layer = 2 Then
                BGVPlaylist.PlayList_Cancel = True
                BGVPlaylist.RunningPlaylistMode = False
                BGVPlaylist.PlaylistItems = Nothing
            ElseIf myCO.Layer = 7 Then
                FGVPlaylist.PlayList_Cancel = True
                FGVPlaylist.RunningPlaylistMode = False
                FGVPlaylist.PlaylistItems = Nothing
            ElseIf myCO.Layer = 4 Then
                BG_BugPlaylist.PlayList_Cancel = True
                BG_BugPlaylist.RunningPlaylistMode = False
                BG_BugPlaylist.PlaylistItems = Nothing
            End If
        End If
    End Sub

End Class
