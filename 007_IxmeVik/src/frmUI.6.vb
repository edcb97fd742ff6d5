' Lays out the main window for three fixed screen sizes, sizes the stacked button panels, runs an
' ordered shutdown when the form closes, and probes the capture card at startup. The Setup_*
' routines position controls from hard-coded coordinates and then call
' SetLocation_ucPerformance_ucScheduler, and SetupButtonPanelSizes copies Panel1's resulting
' bounds onto the other panels. Transition and easing-curve names are loaded from a cache file in
' the user's local application data, or requested once and then written to that file.
' VerifyCaptureCard fills the shared glob_BlackmagicSetings that GetCaptureCardCapabilities and
' LoadLivePreviews read afterwards, so it must run first.
Imports MySql.Data.MySqlClient
Imports System.Linq
Imports System.Management
Imports System.Net.Sockets
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

#Region "UI Size Setup Routines"

    ''' <summary>
    ''' Positions controls for a 1440-wide screen; here the mode adjustment widens the tab strip and
    ''' Panel1 but leaves the right-hand column of controls in place.
    ''' </summary>
    Private Sub Setup_1440x900_UI()

        ' In mini mode, or when switcher mode is off, 111 pixels are added to the widths below
        ' (and, at the larger sizes, to the right column's X).
        Dim iwidthAdjustToSubtractForMode As Integer = 0
        If glob_ProgramSettings.MiniMode Or Not glob_BlackmagicSetings.EnableSwitcherMode Then
            iwidthAdjustToSubtractForMode = 111
        End If

        'Resize the Main COntrols to the sizes that work w/ this resolution
        gbox_Previews.Size = New Size(1170, 305)
        gbox_Previews.Location = New Point(30, 24)

        UcExternalData1.Size = New Size(230, 38)
        UcExternalData1.Location = New Point(1200, 28)

        UcExternalData2.Size = New Size(230, 38)
        UcExternalData2.Location = New Point(1200, 67)

        UcStatCrew1.Size = New Size(230, 80)
        UcStatCrew1.Location = New Point(1200, 106)

        UcStatCrew2.Size = New Size(230, 29)
        UcStatCrew2.Location = New Point(1200, 187)

        Uc_Audio1.Size = New Size(230, 106)
        Uc_Audio1.Location = New Point(1200, 217)

        ' Worked example: with MiniMode on, the width is 1241 + 111 = 1352, so the strip ends at
        ' 32 + 1352 = 1384.
        gboxTabSelect.Size = New Size(1241 + iwidthAdjustToSubtractForMode, 48)
        gboxTabSelect.Location = New Point(32, 324)

        Panel1.Size = New Size(1241 + iwidthAdjustToSubtractForMode, 474)
        Panel1.Location = New Point(32, 372)
        InputPreviewSidePanel.Size = New Size(132, 522)
        InputPreviewSidePanel.Location = New Point(1289, 324)

        ' Must come after UcExternalData1 is placed, because UcPerformance1 copies its X position.
        SetLocation_ucPerformance_ucScheduler(1440)

    End Sub

    ''' <summary>
    ''' Same layout as the 1440 version, but shifted right by 27 pixels, and the right-hand column
    ''' also moves by the mode adjustment.
    ''' </summary>
    Private Sub Setup_1600x900_UI()

        Dim iwidthAdjustToSubtractForMode As Integer = 0
        If glob_ProgramSettings.MiniMode Or Not glob_BlackmagicSetings.EnableSwitcherMode Then
            iwidthAdjustToSubtractForMode = 111
        End If

        'Resize the Main COntrols to the sizes that work w/ this resolution
        gbox_Previews.Size = New Size(1122, 305)
        gbox_Previews.Location = New Point(57, 24)

        UcExternalData1.Size = New Size(230, 38)
        ' Worked example: with switcher mode disabled, X = 1179 + 111 = 1290.
        UcExternalData1.Location = New Point(1179 + iwidthAdjustToSubtractForMode, 28)

        UcExternalData2.Size = New Size(230, 38)
        UcExternalData2.Location = New Point(1179 + iwidthAdjustToSubtractForMode, 67)

        UcStatCrew1.Size = New Size(230, 80)
        UcStatCrew1.Location = New Point(1179 + iwidthAdjustToSubtractForMode, 106)

        UcStatCrew2.Size = New Size(230, 29)
        UcStatCrew2.Location = New Point(1179 + iwidthAdjustToSubtractForMode, 187)

        Uc_Audio1.Size = New Size(230, 106)
        Uc_Audio1.Location = New Point(1179 + iwidthAdjustToSubtractForMode, 217)

        gboxTabSelect.Size = New Size(1352 + iwidthAdjustToSubtractForMode, 48)
        gboxTabSelect.Location = New Point(57, 324)

        Panel1.Size = New Size(1352 + iwidthAdjustToSubtractForMode, 474)
        Panel1.Location = New Point(57, 372)

        InputPreviewSidePanel.Size = New Size(132, 522)
        InputPreviewSidePanel.Location = New Point(1437, 324)

        SetLocation_ucPerformance_ucScheduler(1600)

    End Sub

    ''' <summary>
    ''' Full-HD layout; this is the only size that makes Panel1 and the side panel taller (580 and
    ''' 628 instead of 474 and 522).
    ''' </summary>
    Private Sub Setup_1920x1080_UI()

        Dim iwidthAdjustToSubtractForMode As Integer = 0
        If glob_ProgramSettings.MiniMode Or Not glob_BlackmagicSetings.EnableSwitcherMode Then
            iwidthAdjustToSubtractForMode = 111
        End If

        'Resize the Main COntrols to the sizes that work w/ this resolution
        gbox_Previews.Size = New Size(1344, 305)
        gbox_Previews.Location = New Point(106, 24)

        UcExternalData1.Size = New Size(230, 38)
        UcExternalData1.Location = New Point(1450 + iwidthAdjustToSubtractForMode, 28)

        UcExternalData2.Size = New Size(230, 38)
        UcExternalData2.Location = New Point(1450 + iwidthAdjustToSubtractForMode, 67)

        UcStatCrew1.Size = New Size(230, 80)
        UcStatCrew1.Location = New Point(1450 + iwidthAdjustToSubtractForMode, 106)

        UcStatCrew2.Size = New Size(230, 29)
        UcStatCrew2.Location = New Point(1450 + iwidthAdjustToSubtractForMode, 187)

        Uc_Audio1.Size = New Size(230, 106)
        Uc_Audio1.Location = New Point(1450 + iwidthAdjustToSubtractForMode, 217)

        gboxTabSelect.Size = New Size(1574 + iwidthAdjustToSubtractForMode, 48)
        gboxTabSelect.Location = New Point(106, 324)

        ' Worked example: in mini mode the width is 1574 + 111 = 1685, giving a right edge at 106
        ' + 1685 = 1791.
        Panel1.Size = New Size(1574 + iwidthAdjustToSubtractForMode, 580)
        Panel1.Location = New Point(106, 372)
        InputPreviewSidePanel.Size = New Size(132, 628)
        InputPreviewSidePanel.Location = New Point(1733, 324)

        SetLocation_ucPerformance_ucScheduler(1920)

    End Sub

    ''' <summary>
    ''' Only the X coordinates change; both controls keep their designer Y positions.
    ''' </summary>
    Private Sub SetLocation_ucPerformance_ucScheduler(ByVal UIWidth As Integer)
        UcPerformance1.Location = New Point(UcExternalData1.Location.X, UcPerformance1.Location.Y)
        ' Centres the scheduler on the nominal screen width. For UIWidth 1920 and a 200-wide
        ' control: 960 - 100 = 860. CInt rounds a .5 result to the nearest even number.
        Dim ideltaCenter As Integer = CInt((UIWidth / 2) - (UcButtonScheduler1.Width / 2))
        UcButtonScheduler1.Location = New Point(ideltaCenter, UcButtonScheduler1.Location.Y)
    End Sub


#End Region

#Region "UI Sub-Form Load"

    ''' <summary>
    ''' Stacks Panel2 to Panel10 exactly over Panel1, so it must run after one of the Setup_*
    ''' routines has sized Panel1.
    ''' </summary>
    Private Sub SetupButtonPanelSizes()
        Panel2.Size = Panel1.Size
        Panel2.Location = Panel1.Location

        Panel3.Size = Panel1.Size
        Panel3.Location = Panel1.Location

        Panel4.Size = Panel1.Size
        Panel4.Location = Panel1.Location

        Panel5.Size = Panel1.Size
        Panel5.Location = Panel1.Location

        Panel6.Size = Panel1.Size
        Panel6.Location = Panel1.Location

        Panel7.Size = Panel1.Size
        Panel7.Location = Panel1.Location

        Panel8.Size = Panel1.Size
        Panel8.Location = Panel1.Location

        Panel9.Size = Panel1.Size
        Panel9.Location = Panel1.Location

        Panel10.Size = Panel1.Size
        Panel10.Location = Panel1.Location
    End Sub

#End Region

#Region "Form Close"

    ''' <summary>
    ''' Asks for confirmation when required, then tears subsystems down in a fixed order, then in
    ''' shell-replacement mode offers a machine shutdown or a return to the desktop.
    ''' </summary>
    Private Sub frmUI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'If Form Should Ask for Confirmation before closing the program
        If bConfirmFormClose Then

            ' Guards against showing a dialog owned by a form that is already gone.
            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
            Using mydiaMsgBox As New diaMsgBox("Are you sure you would like to CLOSE LaunchPad?", "Confirm Program Close", True, True, False, True, False, 1)
                If fsplash IsNot Nothing Then
                    fsplash.Hide()
                End If

                ' Hiding the splash first keeps it from sitting over the modal dialog.
                Dim result As DialogResult = mydiaMsgBox.ShowDialog(Me)
                ' Setting e.Cancel keeps the form open, and none of the shutdown steps below run.
                If result = DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                Else
                    mydiaMsgBox.lblMsg.Text = "Please Wait.."
                    mydiaMsgBox.Close()
                    mydiaMsgBox.Dispose()
                End If
            End Using

        End If

        ' Timers are stopped first so their tick handlers do not run while the later steps stop
        ' players and dispose controls.
        frmUI_Close_Timers()

        frmUI_Close_Stats()

        frmUI_Close_RTD()

        frmUI_Close_TCPServer()


        frmUI_Stop_PlayControls()

        frmUI_Close_AudioControls()

        frmUI_Close_Scripts()

        If glob_ProgramSettings.ShellReplacementMode Then

            If Me Is Nothing Or Me.IsDisposed Then Exit Sub
            ' Starts as None, so if the dialog fails to return Yes or OK the code falls through to
            ' starting Explorer.
            Dim diares As DialogResult = DialogResult.None
            Using shutdownMsgBox As New diaMsgBox("Would you like to shutdown the server??" + vbNewLine +
                                          "Click NO to Exit to Windows.", "Shutdown or Exit to Windows", True, True, False, True, False, 1)
                diares = shutdownMsgBox.ShowDialog(Me)
                shutdownMsgBox.Close()
                shutdownMsgBox.Dispose()
            End Using

            ' OK or Yes schedules a system shutdown; any other answer, including No, starts
            ' Explorer.
            If diares = DialogResult.OK Or diares = DialogResult.Yes Then
                ' The -s -t 5 arguments tell the standard Windows tool to power off after a
                ' 5-second delay.
                Call Process.Start("Shutdown.exe", "-s -t 5")
            Else
                Call System.Diagnostics.Process.Start("Explorer.exe")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds a script runner over MediaDir and runs its shutdown scripts; this is the last
    ''' teardown step before the shell-replacement prompt.
    ''' </summary>
    Private Sub frmUI_Close_Scripts()
        Dim myscripts As New clsScripts(MediaDir)
        myscripts.RunShutdownScripts()
    End Sub

    ''' <summary>
    ''' Disables the form-level timers and the registry watcher's polling timer so none of them fire
    ''' during teardown.
    ''' </summary>
    Private Sub frmUI_Close_Timers()
        tmrGetPreviewVideoFormat.Enabled = False

        'License Check Timer
        tmrLicenseCheck.Enabled = False
        tmrMouseHide.Enabled = False

        UcRegKeyWatcher1.tmrReadKeys.Enabled = False
    End Sub

    ''' <summary>
    ''' Closes the translators of both external-data controls.
    ''' </summary>
    Private Sub frmUI_Close_RTD()
        UcExternalData1.CloseTranslator()
        UcExternalData2.CloseTranslator()
    End Sub

    ''' <summary>
    ''' Null checks allow either stats control to be missing; for each one present, its XML load
    ''' timer and block move timer are stopped.
    ''' </summary>
    Private Sub frmUI_Close_Stats()
        If UcStatCrew1 IsNot Nothing Then
            UcStatCrew1.tmrLoadXML.Enabled = False
            UcStatCrew1.tmrBlockMove.Enabled = False
        End If
        If UcStatCrew2 IsNot Nothing Then
            UcStatCrew2.tmrLoadXML.Enabled = False
            UcStatCrew2.tmrBlockMove.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Stops listening on both TCP controls (network and serial) and disables their port-open
    ''' timers.
    ''' </summary>
    Private Sub frmUI_Close_TCPServer()
        UcExternalCntrl_TCP1.ServerListening = False
        UcExternalCntrl_TCP1.ListenOnSerialPort = False
        UcExternalCntrl_TCP1.tmrPortOpen.Enabled = False

        UcExternalCntrl_TCP2.ServerListening = False
        UcExternalCntrl_TCP2.ListenOnSerialPort = False
        UcExternalCntrl_TCP2.tmrPortOpen.Enabled = False

    End Sub

    ''' <summary>
    ''' Stops every player type and timer on each play control, and asks its database workers to
    ''' cancel.
    ''' </summary>
    Private Sub frmUI_Stop_PlayControls()
        'Stop Any Playing Content
        Dim i As Int16 = 0
        If ucPlayCntrl IsNot Nothing Then
            For i = 0 To ucPlayCntrl.Length - 1
                ' Each control has its own Try, so a failure on one is logged and the loop moves
                ' on to the next.
                Try

                    If ucPlayCntrl(i) IsNot Nothing Then
                        ucPlayCntrl(i).StopPlayList(PlayerTypes.MP_Group1)
                        ucPlayCntrl(i).StopPlayList(PlayerTypes.MP_Preview)
                        ucPlayCntrl(i).StopPlayList(PlayerTypes.Player_bg)
                        ucPlayCntrl(i).StopPlayList(PlayerTypes.Player_Group2)
                        With ucPlayCntrl(i)
                            .tmrTOD_Date_VBLs.Enabled = False
                            .tmrFGClipProperties.Enabled = False
                            .tmrDraw_FGOverlay.Enabled = False
                            .tmrDraw_BGOverlay.Enabled = False
                            .tmrBGClipProperties.Enabled = False
                            .tmr_FG_ClipPlaylist.Enabled = False
                            .tmr_BG_BugPlaylist.Enabled = False
                            .tmr_BG_ClipPlaylist.Enabled = False
                            .tmr_FG_BugPlaylist.Enabled = False
                        End With
                        ' CancelAsync only requests cancellation, and the worker must notice it.
                        ' It throws if the worker does not support cancellation, and that throw
                        ' lands in the Catch below.
                        ucPlayCntrl(i).db_BG_bgWorker.CancelAsync()
                        ucPlayCntrl(i).db_FG_bgWorker.CancelAsync()
                    End If
                Catch ex As Exception
                    ' Exceptions with an empty message are swallowed without logging.
                    If Not String.IsNullOrEmpty(ex.Message) Then
                        LOG.AddMSG("Closing Form, frmUI_Close_PlayControls: " & ex.Message, False)
                    End If

                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' The audio is stopped before the control is disposed; after this Uc_Audio1 must not be used
    ''' again.
    ''' </summary>
    Private Sub frmUI_Close_AudioControls()
        Uc_Audio1.StopAudio()

        Uc_Audio1.Dispose()

    End Sub

#End Region

#Region "Transition, Curve, and Misc.TV Capability"


    ''' <summary>
    ''' Returns True only when more than one transition name ends up in glob_Transitions. Names come
    ''' from the cache file if it exists, otherwise they are requested and the file is rewritten.
    ''' </summary>
    Private Function LoadTransitions() As Boolean
        ' The cached list lives in a fixed file under the user's local application data folder.
        Dim fname As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\Launchpad\Transitions01052016.lst"

        ' When the file exists, the result is decided from the file alone; a bad file returns
        ' False without falling back to a request.
        If File.Exists(fname) Then

            Dim dAr() As String
            Try
                dAr = File.ReadAllLines(fname)
            Catch ex As Exception
                LOG.AddMSG("Error Reading Transitions LIST file", True)
                Return False
            End Try

            'Do we have results????
            If dAr IsNot Nothing Then
                ' Needs at least two lines. Worked example: lines "A", "", "B" give Length 3, and
                ' A and B are added, so Count is 2 and the result is True. A one-line file returns
                ' False.
                If dAr.Length > 1 Then
                    For Each tmpstr As String In dAr
                        ' Trim only decides whether a line is blank; the untrimmed text is what
                        ' gets added. Entries are appended, so calling this twice duplicates them.
                        If tmpstr.Trim <> [String].Empty Then glob_Transitions.Add(tmpstr)
                    Next

                    ' Counts the whole global list, including anything that was already in it
                    ' before this call.
                    If glob_Transitions.Count > 1 Then
                        Return True
                    Else
                        LOG.AddMSG("GlobalTransition list was created, but returned 1 or fewer items", True)
                        Return False
                    End If
                Else
                    LOG.AddMSG("Transition list was read, but returned 1 or fewer items", True)
                    LOG.AddMSG("", True)
                    Return False
                End If
            Else
                LOG.AddMSG("Transition list was read, but returned NULL array", True)
                Return False
            End If
        End If

        'Else - No file
        If glob_RequestTransitions() Then
            ' The file is written only when more than one name came back, so a failed request
            ' leaves no cache behind.
            If glob_Transitions.Count > 1 Then

                'Delete File if it exists;              
                If File.Exists(fname) Then
                    Try
                        File.Delete(fname)
                    Catch ex As Exception
                        LOG.AddMSG("Attempted to delete transition LISt FAILED", True)
                        Return False
                    End Try
                End If

                'Create a Blank File Now
                Dim sw As New StreamWriter(fname)
                ' Blank entries are skipped, so the file holds only lines that will pass the blank
                ' test when read back.
                For Each tmpstr As String In glob_Transitions

                    If tmpstr.Trim = [String].Empty Then
                        Continue For
                    End If
                    sw.WriteLine(tmpstr)
                Next
                sw.Close()
                sw.Dispose()
                sw = Nothing

                ' The file writer is closed before this point, so the cache is complete for the
                ' next run.
                Return True
            Else
                LOG.AddMSG("GlobalTransition list was retrurned by control, but returned 1 or fewer items", True)
                Return False
            End If

        Else
            LOG.AddMSG("glob_RequestTransitionsAndCurves() FAILED", True)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same cache-or-request logic as LoadTransitions, but it fills glob_EaseinCurves and uses its
    ''' own Curves.lst file.
    ''' </summary>
    Private Function LoadCurves() As Boolean
        Dim fname As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\ObraVia\Launchpad\Curves.lst"

        If File.Exists(fname) Then

            Dim dAr() As String
            Try
                dAr = File.ReadAllLines(fname)
            Catch ex As Exception
                LOG.AddMSG("Error Reading Curves LIST file", True)
                Return False
            End Try

            'Do we have results????
            If dAr IsNot Nothing Then
                If dAr.Length > 1 Then
                    For Each tmpstr As String In dAr
                        If tmpstr.Trim <> [String].Empty Then glob_EaseinCurves.Add(tmpstr)
                    Next

                    If glob_EaseinCurves.Count > 1 Then
                        Return True
                    Else
                        LOG.AddMSG("GlobalCurve list was created, but returned 1 or fewer items", True)
                        Return False
                    End If
                Else
                    LOG.AddMSG("Curve list was read, but returned 1 or fewer items", True)
                    LOG.AddMSG("", True)
                    Return False
                End If
            Else
                LOG.AddMSG("Curve list was read, but returned NULL array", True)
                Return False
            End If
        End If

        'Else - No file
        If glob_RequestEasingCurves() Then
            ' As with transitions, fewer than two curves counts as failure, and no file is
            ' written.
            If glob_EaseinCurves.Count > 1 Then

                'Delete File if it exists;              
                If File.Exists(fname) Then
                    Try
                        File.Delete(fname)
                    Catch ex As Exception
                        LOG.AddMSG("Attempted to delete Curve List FAILED", True)
                        Return False
                    End Try
                End If

                'Create a Blank File Now
                Dim sw As New StreamWriter(fname)
                For Each tmpstr As String In glob_EaseinCurves

                    If tmpstr.Trim = [String].Empty Then
                        Continue For
                    End If
                    sw.WriteLine(tmpstr)
                Next
                sw.Close()
                sw.Dispose()
                sw = Nothing
                Return True
            Else
                LOG.AddMSG("GlobalCurve list was retrurned by control, but returned 1 or fewer items", True)
                Return False
            End If

        Else
            LOG.AddMSG("glob_RequestEasingCurves() FAILED", True)
            Return False
        End If

    End Function

#End Region

#Region "3D Hardware Check"

    ''' <summary>
    ''' Reports progress in the window title and sets the capture and switcher flags from the number
    ''' of capture devices.
    ''' </summary>
    Private Sub VerifyCaptureCard()
        ' The title bar is the progress display, and Update repaints it immediately.
        Me.Text = ">Searching For SDI Capture card..."
        Me.Update()
        LOG.AddMSG("Searching For SDI Capture card.", False)
        ' Mini mode skips all hardware probing and turns off capture and switcher support.
        If glob_ProgramSettings.MiniMode Then
            glob_BlackmagicSetings.IsCaptureCardInstalled = False
            glob_BlackmagicSetings.IsSwitcherModeSupported = False
            glob_BlackmagicSetings.EnableSwitcherMode = False
            SDIPlayoutConfigurationToolStripMenuItem.Visible = False
            Exit Sub
        End If


        Me.Text = ">Getting number of devices..."
        refreshMe()
        ' The device count alone picks the configuration below.
        Dim numCaptureDevices As Int16 = mvp.GetNumCaptureDevices()

        LOG.AddMSG("VerifyCaptureCard -> " & "Number of capture devices is " & numCaptureDevices.ToString(), False)

        Me.Text = ">Number of capture devices is " & numCaptureDevices.ToString()
        refreshMe()
        ' The short sleep plus DoEvents lets the new title paint before the next, possibly slow,
        ' call.
        Threading.Thread.Sleep(100)
        Windows.Forms.Application.DoEvents()

        ' Eight devices select the configuration that supports switcher mode, with a separate
        ' switcher input.
        If numCaptureDevices = 8 Then
            LOG.AddMSG("VerifyCaptureCard -> " & "Configure IO for Decklink Quad2", False)
            With glob_BlackmagicSetings
                .LaunchPad3_SDI1_OutputDescription = "Decklink Quad (7)"
                .LaunchPad3_SDI2_OutputDescription = "Decklink Quad (5)"
                .IsCaptureCardInstalled = True
                .IsSwitcherModeSupported = True
                .Switcher_SelectedInput = "Decklink Quad (1)"
            End With

        ElseIf numCaptureDevices = 4 Then
            ' Four devices mark the card as installed but force switcher mode off.
            LOG.AddMSG("VerifyCaptureCard -> " & "Configure IO for Decklink Quad (Original Defaults)", False)
            With glob_BlackmagicSetings
                .LaunchPad3_SDI1_OutputDescription = "Decklink SDI (3)"
                .LaunchPad3_SDI2_OutputDescription = "Decklink SDI (1)"
                .IsSwitcherModeSupported = False
                .EnableSwitcherMode = False
                .IsCaptureCardInstalled = True
                .Switcher_SelectedInput = "Decklink SDI (1)"
            End With

        Else
            ' Any other count marks the card as not installed, but leaves the switcher flags as
            ' they were.
            LOG.AddMSG("VerifyCaptureCard -> " & "Number of available devices is not 4 or 8 - Verify card is installed properly and or pin mapping is correct", True)
            glob_BlackmagicSetings.IsCaptureCardInstalled = False
            SDIPlayoutConfigurationToolStripMenuItem.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Queries output capability IDs 0 to 21 on the SDI1 output device chosen by VerifyCaptureCard,
    ''' and appends each valid one to globCaptureCardCapabilities.
    ''' </summary>
    Private Sub GetCaptureCardCapabilities()
        Dim cnt As Integer = 0
        ' There are 22 iterations, each with a 100 ms sleep, so this takes at least about 2.2
        ' seconds.
        While cnt <= 21
            LOG.AddMSG("Testing Capture Card [" & glob_BlackmagicSetings.LaunchPad3_SDI1_OutputDescription & "] Capability ID #" & cnt.ToString(), False)
            splash_dspl("Searching For SDI Capture card...ID " & cnt)
            Dim _deviceName As String = glob_BlackmagicSetings.LaunchPad3_SDI1_OutputDescription
            Dim _displayName As String = "", tmpWidth As Integer, tmpHeight As Integer, tmpbitDepth As Long, tmpNumChan As Long

            ' Width, height, bit depth, channel count and display name come back through ByRef
            ' arguments.
            mvp.getDecklinkVideoOutResolution(_deviceName, cnt, tmpWidth, tmpHeight, tmpbitDepth, tmpNumChan, _displayName)
            LOG.AddMSG("tmpDisplayName[" & _displayName & "], tmpWidth[" & tmpWidth & "], tmpHeight[" & tmpHeight & "]", False)

            ' An entry is kept only with a non-empty name and a positive width and height; the
            ' rest are logged and skipped.
            If _displayName <> "" And tmpWidth > 0 And tmpHeight > 0 Then

                'Array Increment
                Dim CurArChangeValue As Int32 = 0
                If globCaptureCardCapabilities Is Nothing Then
                    CurArChangeValue = 0
                Else
                    ' The array grows by one slot per valid entry. It is not cleared first, so
                    ' repeated calls keep adding to it.
                    CurArChangeValue = globCaptureCardCapabilities.Length
                End If

                'Redim Array Increment
                ReDim Preserve globCaptureCardCapabilities(CurArChangeValue)

                'Assign to globCaptureCardCapabilities array
                globCaptureCardCapabilities(CurArChangeValue) = New clsDecklinkCapabilities()
                ' CapID keeps the queried ID because skipped IDs leave gaps. Worked example: if
                ' IDs 0 and 1 fail and ID 2 succeeds, index 0 holds CapID 2.
                With globCaptureCardCapabilities(CurArChangeValue)
                    .CapDesc = _displayName
                    .CapHeight = tmpHeight
                    .CapWidth = tmpWidth
                    .CapID = cnt
                End With
            Else
                LOG.AddMSG("Missing Parameter(s)", True)
            End If

            ' Lets the splash text repaint between hardware queries.
            Threading.Thread.Sleep(100)
            Windows.Forms.Application.DoEvents()
            cnt += 1

        End While
    End Sub

    ''' <summary>
    ''' Update repaints pending invalid areas at once, and DoEvents processes the queued window
    ''' messages.
    ''' </summary>
    Private Sub refreshMe()
        Me.Update()
        Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' For each of the four input preview panels, binds a live video input to that panel's window
    ''' handle through mvp, at 60 frames per second.
    ''' </summary>
    Private Sub LoadLivePreviews()
        Dim numCaptureDevices = 0, StatHandle1 As Int16 = 0
        Dim NumberOfFramesPerSecond As Double = 60

        numCaptureDevices = mvp.GetNumCaptureDevices()

        ' Without an installed card no previews are set up, and only the final refresh runs.
        If glob_BlackmagicSetings.IsCaptureCardInstalled Then
            Dim programWindowRef As Int16
            Dim layerRef As Int16
            Dim signRef As Int16
            Dim previewHandle As Int64

            Dim sectionRef As Int16
            Dim retSetcolor_1 As Boolean
            Dim retSetcolor_3 As Boolean
            Dim retSetcolor_4 As Boolean

            'INPUT PREVIEW 1
            'INPUT PREVIEW 1
            'INPUT PREVIEW 1

            If pnlInput1_Preview.IsHandleCreated Then

                ' A panel whose handle is not yet created, or is zero, is skipped, and its preview
                ' stays empty.
                previewHandle = 0
                previewHandle = pnlInput1_Preview.Handle.ToInt64

                If previewHandle <> [IntPtr].Zero.ToInt64 Then

                    ' Registers the panel as a render target; the returned reference is not used
                    ' afterwards.
                    programWindowRef = mvp.AddProgramWindow2(previewHandle, False, NumberOfFramesPerSecond)
                    ' The preview sign matches the panel's pixel size, so the full-panel section
                    ' below maps one to one.
                    signRef = mvp.AddPreviewSign(pnlInput1_Preview.Width, pnlInput1_Preview.Height)

                    'Keep track of 1st signRef so we can set Current Selected Sign 
                    StatHandle1 = signRef

                    ' Each preview gets a distinct name, numbered 1 to 4.
                    mvp.setSignName(signRef, "__Preview1__")
                    layerRef = mvp.AddLayer(signRef, "LIVE")
                    ' The source and destination rectangles are both the whole panel, giving a
                    ' single section that fills it.
                    sectionRef = mvp.AddSection(signRef, layerRef, 0, 0, pnlInput1_Preview.Width, pnlInput1_Preview.Height, 0, 0, pnlInput1_Preview.Width, pnlInput1_Preview.Height)
                    retSetcolor_1 = mvp.setSectionBkColor(signRef, layerRef, sectionRef, 0, 0, 255, 255)

                    ' Ties the sign to the same handle that was registered as the program window
                    ' above.
                    mvp.setSignProgramWindow(signRef, previewHandle)
                    mvp.setClipResizeOption(signRef, layerRef, _ResizeOptions._Stretch, 1)
                    ' Stretch resize scales the input to the panel, and the device opened is the
                    ' switcher input with the same number.
                    mvp.openVideoDevice2(signRef, layerRef, glob_BlackmagicSetings.Switcher_Input1, False, 0, 0)
                    refreshMe()
                End If

            End If

            'INPUT PREVIEW 2
            'INPUT PREVIEW 2
            'INPUT PREVIEW 2
            If pnlInput2_Preview.IsHandleCreated Then

                ' Repeats the preview 1 sequence for panel 2, except that its sign reference is
                ' not stored.
                previewHandle = 0
                previewHandle = pnlInput2_Preview.Handle.ToInt64

                If previewHandle <> [IntPtr].Zero.ToInt64 Then

                    ' Each panel gets its own program window, and the references from the earlier
                    ' panels are overwritten.
                    programWindowRef = mvp.AddProgramWindow2(previewHandle, False, NumberOfFramesPerSecond)

                    signRef = mvp.AddPreviewSign(pnlInput2_Preview.Width, pnlInput2_Preview.Height)

                    mvp.setSignName(signRef, "__Preview2__")
                    layerRef = mvp.AddLayer(signRef, "LIVE")
                    sectionRef = mvp.AddSection(signRef, layerRef, 0, 0, pnlInput2_Preview.Width, pnlInput2_Preview.Height, 0, 0, pnlInput2_Preview.Width, pnlInput2_Preview.Height)
                    retSetcolor_1 = mvp.setSectionBkColor(signRef, layerRef, sectionRef, 0, 0, 255, 255)

                    mvp.setSignProgramWindow(signRef, previewHandle)
                    mvp.setClipResizeOption(signRef, layerRef, _ResizeOptions._Stretch, 1)
                    mvp.openVideoDevice2(signRef, layerRef, glob_BlackmagicSetings.Switcher_Input2, False, 0, 0)
                    refreshMe()
                End If

            End If

            'INPUT Preview 3
            'INPUT Preview 3 
            'INPUT Preview 3

            If pnlInput3_Preview.IsHandleCreated Then

                ' Same sequence for panel 3, using Switcher_Input3.
                previewHandle = 0
                previewHandle = pnlInput3_Preview.Handle.ToInt64

                If previewHandle <> [IntPtr].Zero.ToInt64 Then

                    programWindowRef = mvp.AddProgramWindow2(previewHandle, False, NumberOfFramesPerSecond)

                    signRef = mvp.AddPreviewSign(pnlInput3_Preview.Width, pnlInput3_Preview.Height)

                    mvp.setSignName(signRef, "__Preview3__")
                    layerRef = mvp.AddLayer(signRef, "LIVE")
                    sectionRef = mvp.AddSection(signRef, layerRef, 0, 0, pnlInput3_Preview.Width, pnlInput3_Preview.Height, 0, 0, pnlInput3_Preview.Width, pnlInput3_Preview.Height)
                    retSetcolor_3 = mvp.setSectionBkColor(signRef, layerRef, sectionRef, 0, 0, 255, 255)

                    mvp.setSignProgramWindow(signRef, previewHandle)
                    mvp.setClipResizeOption(signRef, layerRef, _ResizeOptions._Stretch, 1)
                    mvp.openVideoDevice2(signRef, layerRef, glob_BlackmagicSetings.Switcher_Input3, False, 0, 0)
                    refreshMe()
                End If

            End If

            'INPUT PREVIEW 4
            'INPUT PREVIEW 4
            'INPUT PREVIEW 4

            If pnlInput4_Preview.IsHandleCreated Then


                ' Same sequence for panel 4, using Switcher_Input4.
                previewHandle = 0
                previewHandle = pnlInput4_Preview.Handle.ToInt64

                If previewHandle <> [IntPtr].Zero.ToInt64 Then

                    programWindowRef = mvp.AddProgramWindow2(previewHandle, False, NumberOfFramesPerSecond)

                    signRef = mvp.AddPreviewSign(pnlInput4_Preview.Width, pnlInput4_Preview.Height)

                    mvp.setSignName(signRef, "__Preview4__")
                    layerRef = mvp.AddLayer(signRef, "LIVE")

                    sectionRef = mvp.AddSection(signRef, layerRef, 0, 0, pnlInput4_Preview.Width, pnlInput4_Preview.Height, 0, 0, pnlInput4_Preview.Width, pnlInput4_Preview.Height)

                    retSetcolor_4 = mvp.setSectionBkColor(signRef, layerRef, sectionRef, 0, 0, 255, 255)

                    mvp.setSignProgramWindow(signRef, previewHandle)
                    mvp.setClipResizeOption(signRef, layerRef, _ResizeOptions._Stretch, 1)
                    mvp.openVideoDevice2(signRef, layerRef, glob_BlackmagicSetings.Switcher_Input4, False, 0, 0)
                    refreshMe()
                End If

            End If
        End If
        ' Runs even when no card is installed, so the form always repaints after this call.
        refreshMe()
    End Sub

#End Region

End Class
