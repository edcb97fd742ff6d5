' Runs the main form's startup and builds its outputs. frmUI_Load goes through a fixed sequence:
' settings, licensing, folders, output settings and capture devices, layout and outputs, UI
' controls, inputs, maintenance checks, servers, the button page, timers and scripts. Each step is
' announced on the splash form through log_dspl. SetupOutputForEachLayout walks the layouts held
' in tmpLOCntnr and routes each one by the text of its RenderToOutput to the graphics-window,
' numbered SDI or ndi path. The gfx and SDI paths end in INIT_AddSigns_Layers_Sections_FromLayout,
' which creates the sign and ties it to its renderer. The splash helpers test fsplash or
' splWorking for Nothing and disposal first, so they do nothing once Load has closed and cleared
' fsplash at its end.
Imports System.IO
Imports Microsoft.Win32
Imports System.Management.Instrumentation
Imports System.Threading
Imports System.Linq


Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True as soon as this form or mvp is disposed or in the middle of disposing, and
    ''' False only when both are still alive. Or is not short-circuiting, so both flags of each
    ''' object are read on every call.
    ''' </summary>
    Public Function aborting() As Boolean
        If Me.IsDisposed = True Or Me.Disposing = True Then
            Return True
        ElseIf mvp.IsDisposed = True Or mvp.Disposing = True Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Writes msg to LOG as a non-error entry, then brings the splash back and puts msg in its
    ''' status label. The final Refresh repaints the whole splash at once, because Load runs on the
    ''' UI thread and does not yield between steps. Unlike splash_dspl, show_splash and hide_splash,
    ''' the Refresh call does not check fsplash first, so this method can only be used while fsplash
    ''' is still set.
    ''' </summary>
    Private Sub log_dspl(ByVal msg As String)
        '******************************************************************************
        'adds a message to the splash screen
        '******************************************************************************
        LOG.AddMSG(msg, False)

        ' The splash is shown before its label changes, so a splash that was hidden around a
        ' dialog becomes visible again with the new text.
        show_splash()
        splash_dspl(msg)
        fsplash.Refresh()
    End Sub

    ''' <summary>
    ''' Changes only the status text: it does not log and does not change visibility. Update paints
    ''' just the label so the text appears during long synchronous steps. Nothing happens when
    ''' fsplash is Nothing or already disposed.
    ''' </summary>
    Private Sub splash_dspl(ByVal msg As String)
        If fsplash Is Nothing = False Then
            If fsplash.IsDisposed = False Then
                fsplash.lblStatus.Text = msg
                fsplash.lblStatus.Update()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Hides the splash without disposing it, so show_splash can bring it back later. It uses the
    ''' same guards as splash_dspl, so it is harmless once the splash is gone.
    ''' </summary>
    Private Sub hide_splash()
        If fsplash Is Nothing = False Then
            If fsplash.IsDisposed = False Then
                fsplash.Hide()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of hide_splash. Load pairs a hide_splash before each step that may open its own
    ''' window with a show_splash after it.
    ''' </summary>
    Private Sub show_splash()
        If fsplash Is Nothing = False Then
            If fsplash.IsDisposed = False Then
                fsplash.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the separate working indicator with the fixed text "WORKING..." and repaints its label
    ''' immediately. Does nothing if splWorking is Nothing or disposed.
    ''' </summary>
    Private Sub show_working_splash()
        If splWorking Is Nothing = False Then
            If splWorking.IsDisposed = False Then
                splWorking.Show()
                splWorking.lblWorking.Text = "WORKING..."
                splWorking.lblWorking.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only hides the working indicator and leaves its label text as it was, so the next
    ''' show_splash call sets it again.
    ''' </summary>
    Private Sub hide_working_splash()
        If splWorking Is Nothing = False Then
            If splWorking.IsDisposed = False Then
                splWorking.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when Displays is Nothing or empty. A failure in
    ''' INIT_OpenVideoInputDevices is logged and shown on the splash but still ends in True, so the
    ''' result does not tell the caller whether the devices opened. Load calls this only when some
    ''' output is in in-line mode, and it ignores the result.
    ''' </summary>
    Private Function INIT_setupVideoInputDevices() As Boolean
        If Displays Is Nothing Then
            LOG.AddMSG("Displays() is NOTHING", True)
            Return False
        End If

        If Displays.Length <= 0 Then
            LOG.AddMSG("Displays().length is < 0", True)
            Return False
        End If

        ' The test passes for every model except MINI, and also whenever the model is CG.
        If glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.MINI Or glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Then
            log_dspl("OpenVideoDevices...")
            If INIT_OpenVideoInputDevices() = False Then
                LOG.AddMSG("Error opening SDI device for Output", True)
                splash_dspl("Error opening SDI device for Output...")
                refreshMe()
            End If
            ' Blocks the UI thread for one second after the open attempt, whether the open
            ' succeeded or not.
            Threading.Thread.Sleep(1000)
        End If
        Return True
    End Function

    ''' <summary>
    ''' The first server always starts through IntExternalControl. The second starts only when the
    ''' model is not MINI and at least one output device is in in-line mode. Both conditions use
    ''' And, so both are evaluated on every call.
    ''' </summary>
    Private Sub setupTcpServer()
        LOG.AddMSG("Starting TCP Server - Remotes & API", False)
        splash_dspl("Starting TCP Server 1...")
        IntExternalControl()

        '*** external server for IOS app(s)
        If glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.MINI And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
            LOG.AddMSG("Starting TCP Server - IOS App", False)
            splash_dspl(">Starting TCP Server2 ...")
            IntExternalControl2()
        End If
    End Sub

    ''' <summary>
    ''' Returns False in every case and sets the form caption to the empty LastUsedFile. Load
    ''' therefore always takes its open-or-create button page branch.
    ''' </summary>
    Private Function ButtonPageLoadLastUsed() As Boolean
        Dim LastUsedFile As String = ""
        Me.Text = LastUsedFile

        Return False
    End Function

    ''' <summary>
    ''' Builds the path of the ButtonPages subfolder under MediaDir, adding a backslash first when
    ''' MediaDir lacks one, so "D:\Media" becomes "D:\Media\ButtonPages". Returns True only if that
    ''' folder exists, listing it succeeds and at least one *.btn file is present. Any exception
    ''' from the listing is swallowed and reported as False.
    ''' </summary>
    Private Function ButtonPageDoPagesExist() As Boolean
        Dim sDir As String = MediaDir
        If sDir.EndsWith("\") = False Then sDir = sDir & "\"
        sDir = sDir & "ButtonPages"

        If Directory.Exists(sDir) = False Then Return False

        Dim bError As Boolean = False
        Dim PageFiles() As String = Nothing
        Try
            PageFiles = IO.Directory.GetFiles(sDir, "*.btn")
        Catch ex As Exception
            bError = True
        End Try

        If bError = True Then Return False
        If PageFiles Is Nothing Then Return False
        If PageFiles.Length <= 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Runs the whole startup on the UI thread, and later steps depend on the state that earlier
    ''' ones leave behind. The process is terminated with End when administrator rights are missing,
    ''' when the license or EULA check fails, or when the server lookup reports that a temporary
    ''' license was used. A failed settings read only returns early, before the splash has been
    ''' shown, and skips everything else.
    ''' </summary>
    Private Sub frmUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Writes a blank entry to the log before the start time and version entries of this run.
        LOG.AddMSG(" ", False)
        LOG.AddMSG("App Starting @ " & Now.ToString, False)
        LOG.AddMSG("Version" & Application.ProductVersion.ToString, False)

        ' End stops the process immediately, so none of the remaining Load steps run and no form
        ' closing events are raised.
        If glob_IsAppRunningAsAdmin() = False Then
            MsgBox("Please ensure LaunchPad is running with Administrator privileges.")
            End
        End If

        If ReadGlobProgramSettings() = False Then
            If Me Is Nothing Or Me.IsDisposed = True Then
            Else
                Using mdia As New diaMsgBox("There was an ERROR reading the Program settings", _
                      "Settings Read Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)

                    mdia.ShowDialog()
                    mdia.Dispose()
                End Using
                LOG.AddMSG("There was an ERROR reading the Program settings", True)
            End If

            Return
        End If
        ' This line is only reached when ReadGlobProgramSettings succeeded, so the flag is True
        ' only after a successful read.
        glob_ProgramSettings.SettingsWereLoadedProperly = True
        LOG.AddMSG("Debugging is " & glob_ProgramSettings.Debug.ToString, False)
        ' glob_Debug receives a copy of the Boolean, so changing the Debug setting later does not
        ' update it.
        glob_Debug = glob_ProgramSettings.Debug 'short version

        fsplash.Show()
        fsplash.RefreshMe()
        '*** display splash for 3 seconds before doing any work
        Dim StartTime As DateTime = Now
        ' DoEvents pumps the message queue on each pass, so the splash stays painted and
        ' responsive. Queued events for this form can therefore run before Load continues.
        While Now < StartTime.AddSeconds(3)
            Application.DoEvents()
        End While

        log_dspl("Checking System Name")
        hide_splash()
        CheckForSystemName()
        show_splash()

        log_dspl("Starting license validation")
        hide_splash()

        ' License or EULA failure ends the process here, while the splash is still hidden.
        If LicenseEULACheck() = False Then
            End
        End If

        show_splash()
        ' A non-empty temporary license keeps the splash up for three more seconds and blocks the
        ' UI thread meanwhile.
        If glob_ProgramSettings.SoftwareTempLicense <> "" Then
            Thread.Sleep(3000)
        End If

        Dim UsedTempLicense As Boolean
        ' Only the NONE model asks the server for a license. If UsedTempLicense is True
        ' afterwards, the form is closed and the process ends.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.NONE Then
            hide_splash()
            GetLicenseFromServer(UsedTempLicense)
            show_splash()
            If UsedTempLicense Then
                Me.Close()
                End
            End If
        End If


        LOG.AddMSG("License is Valid, Checking last time called home.", False)
        ' Compares only the date part of Now, so a call is attempted whenever today differs from
        ' LastCallHomeDate, whether that date is earlier or later. The stored date is not changed
        ' here. The system name check runs again in this branch before CallHome.
        If Now.Date <> glob_ProgramSettings.LastCallHomeDate Then
            '*** no call home today.
            LOG.AddMSG("We have NOT called home today. Attempting call", False)

            log_dspl("Checking Servers..")
            hide_splash()
            CheckForSystemName()
            show_splash()
            myClsUnlock.CallHome()

        Else
            LOG.AddMSG("We have called home today.", False)
        End If

        '*******************************************************************************************
        '*** Setup and check some folders
        '*******************************************************************************************
        log_dspl("Setting Media Folders...")
        hide_splash()
        ' MediaDir is used by the folder building, backup purge, button page and script steps that
        ' follow, so it is set before any of them run.
        setMediaDir()
        show_splash()

        log_dspl("Building Sub Folders...")
        BuildSubFolders(MediaDir)

        log_dspl("Purging old button page archives...")
        CleanOldButtonPageBackups(MediaDir)

        '*******************************************************************************************
        '*** These functions must come before any setup or layout reading. 
        '*******************************************************************************************
        log_dspl("Loading Output Settings...")
        Read_OutputSettings()

        log_dspl("Setting I/O Device Names...")
        Dim cdrIO_DeviceNames As String = String.Empty
        ' The call fills cdrIO_DeviceNames. An empty result is treated as no capture cards, and
        ' the input-list and capability steps below are skipped on the same test.
        INIT_GetInstalledCaptureCards(cdrIO_DeviceNames)

        If String.IsNullOrEmpty(cdrIO_DeviceNames) = False Then
            glob_OutputSettings.AssignDecklinkOutputDevices(cdrIO_DeviceNames)
            glob_OutputSettings.AssignDecklinkInputDevices(cdrIO_DeviceNames)
        Else
            LOG.AddMSG("No device names were returned from Decklink. Removing SDI Output.", True)
            ' With no device names, all four SDI slots are reset to mode None with blank output
            ' and input names and CapID -1, and the SDI playout menu is hidden. Layouts read later
            ' then find no configured SDI device.
            glob_OutputSettings.SDI_1.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
            glob_OutputSettings.SDI_1.Output_DeviceName = String.Empty
            glob_OutputSettings.SDI_1.Input_DeviceName = String.Empty
            glob_OutputSettings.SDI_1.CapID = -1
            glob_OutputSettings.SDI_2.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
            glob_OutputSettings.SDI_2.Output_DeviceName = String.Empty
            glob_OutputSettings.SDI_2.Input_DeviceName = String.Empty
            glob_OutputSettings.SDI_2.CapID = -1
            glob_OutputSettings.SDI_3.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
            glob_OutputSettings.SDI_3.Output_DeviceName = String.Empty
            glob_OutputSettings.SDI_3.Input_DeviceName = String.Empty
            glob_OutputSettings.SDI_3.CapID = -1
            glob_OutputSettings.SDI_4.Current_MODE = clsOutputs.SDIOutput.SDI_Modes.None
            glob_OutputSettings.SDI_4.Output_DeviceName = String.Empty
            glob_OutputSettings.SDI_4.Input_DeviceName = String.Empty
            glob_OutputSettings.SDI_4.CapID = -1
            SDIPlayoutConfigurationToolStripMenuItem.Visible = False
        End If
        ' The file is saved in both branches, so it keeps either the newly assigned device names
        ' or the cleared SDI slots.
        SaveGlobOutputSettingsFile()

        '*** Needed for VideoSources tab
        '*********************************************************************
        '*********************************************************************
        '*** Create global list of available devices we can use for previews
        '*********************************************************************
        '*********************************************************************
        '*** Note: this related to the Video Source tab so could get moved - it's here for now for clarity so all code dealing with input can be consecutive
        '*** Note: we will have already read output settings 
        '*** For Inputs we can see a list of ALL installed SDI inputs, regardless of output mode
        '*** Must do before GetCapCardCap() and before reading layout
        '***
        '*** Search for devices
        '*** but only add them as available caps if their capability is above < 1080i25 (Do not show SDI devices that are NOT possible to configure)
        '***
        If String.IsNullOrEmpty(cdrIO_DeviceNames) = False Then
            log_dspl("Search for available input devices...")
            CreateListOfAvailableInputDevices()
        Else
            log_dspl("No Input devices found. Skip.")
        End If
        '*** We will iterate over enabled outputs from the settings

        If String.IsNullOrEmpty(cdrIO_DeviceNames) = False Then
            log_dspl("Getting capture capabilities...")
            GetCaptureCardCapabilities(cdrIO_DeviceNames)
        Else
            log_dspl("No capture devices found. Skip capabilities.")
        End If
        '***
        '*** Needed for VideoSources tab
        '*********************************************************************
        '*********************************************************************

        log_dspl("Loading Layout...")
        ' The output, display-class and play-control steps below all work from tmpLOCntnr, so the
        ' layout is read before any of them.
        ReadLayoutToLayoutContainer("")
        Me.Update()

        log_dspl("Create Outputs from Layout...")
        SetupOutputForEachLayout()

        log_dspl("Creating display classes..")
        CreateDisplayClasses(tmpLOCntnr)

        log_dspl("Requesting transitions and curves..")
        RequestTransitions_Curves()

        log_dspl("Read Brightness Profiles..")
        glob_ReadBrightnessColorSettings()

        log_dspl("Configure UI Elements...")
        setup_UI()
        ' The main form is shown only after setup_UI. The splash then keeps reporting the
        ' remaining steps on top of it.
        Me.Show()
        refreshMe()

        log_dspl("Configure UI Controls...")
        Create_ucPlayCtrl_UI(tmpLOCntnr)

        log_dspl("Building Media Buttons...")
        Setup_4_AddUCMediaBtns_NEW()

        ' Needs ucPlayCntrl, so it runs after Create_ucPlayCtrl_UI. With no play controls the
        ' stop-all buttons stay where they are.
        AlignStopAllButtons()

        log_dspl("Building button classes...")
        InstanceCLSButtons()

        log_dspl("Configure Video Inputs...")
        ' Video input devices are opened only when at least one output device is in in-line mode.
        If glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
            INIT_setupVideoInputDevices()
        End If


        ' Live previews, the default switcher input below and the preview-format timer all need
        ' the PRO_3G model and an in-line device.
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
            '*** load preview of inputs
            show_splash()
            log_dspl("Loading Live Previews...")
            INIT_LoadLivePreviews()
        End If
        show_splash()
        log_dspl("Configure Default Live Input...")
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
            log_dspl("Selecting First Input for default switcher input...")
            '*** 12/23/2014
            '*** we need to setup at least one switcher source. Looking for an SDI1
            '*** we can write an include search for all sdi inputs and add to list
            '*** PROBLEM if first input is, say, SD, it won't work! You can't cut/fade to SD size layout (will crash)
            If glob_OutputSettings Is Nothing = False AndAlso glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing = False AndAlso glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                '*** just looking for SDI here shouldn't be a prob, just HD probably
                If glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("1") = True Then
                    ' Only the first available input name is checked. The first of the digits 1 to
                    ' 4 found in it, tested in that order, picks the input, so "SDI 3 (1080)"
                    ' selects 1 because it contains a 1. If none of these digits occur, no
                    ' switcher input is set.
                    setSwitcherInput("1", "Cut")

                ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("2") = True Then
                    setSwitcherInput("2", "Cut")

                ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("3") = True Then
                    setSwitcherInput("3", "Cut")

                ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("4") = True Then
                    setSwitcherInput("4", "Cut")
                End If
            End If

        End If
        hide_splash()
        '*** Login securty Byte
        hide_splash()

        UpgradeReminder()
        show_splash()
        If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G AndAlso glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
            ' Started under the same PRO_3G and in-line condition as the live previews.
            tmrGetPreviewVideoFormat.Enabled = True
        End If

        '*** Enable publishing upgrades - for us only
        tsmPublish.Visible = Debugger.IsAttached


        hide_splash()
        ' AdminLogin runs with the splash hidden. It is shown again right after.
        AdminLogin()


        show_splash()

        '******************************************************************************************
        '*** Check filters after the hardware is checked...
        '******************************************************************************************
        show_splash()
        log_dspl("Checking Windows Update..")
        ' Disabling is attempted only if stopping the service succeeded. Each outcome is only
        ' logged and never shown to the user, and startup continues either way.
        If IsWindowsUpdateRunning() = True Then
            LOG.AddMSG("Windows Update is enabled. Attempt to disable.", True)
            If StopUpdateService() = True Then
                If DisableUpdateService() = True Then
                    LOG.AddMSG("frmUI->DisableUpdateService successful", False)
                Else
                    LOG.AddMSG("frmUI->DisableUpdateService RETURNED FALSE", True)
                End If
            Else
                LOG.AddMSG("frmUI->StopUpdateService RETURNED FALSE", True)
            End If
        End If

        ' The registry check is skipped for the NONE and CG models. Problems reported by
        ' VerifyWindowsHacks through Errors produce a single modal warning, and startup then
        ' continues.
        If glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.NONE And glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.CG Then
            log_dspl("Checking Filter Settings..")
            Dim Errors As Boolean = False
            VerifyWindowsHacks(Errors)
            If Errors = True Then
                hide_splash()
                Dim mdia As New diaMsgBox("WARNING: Critical system settings are not set properly" & vbCrLf & _
                                          "Please contact ObraVia tech support as soon as possible", _
                                          "Registry settings not optimal", True, False, False, False, False, 1, diaMsgBox.FontSize.Font_16)
                ' Passing Me makes the main form the owner of the warning dialog.
                mdia.ShowDialog(Me)
                mdia.Close()
                mdia.Dispose()
            End If

        End If
        '******************************************************************************************



        log_dspl("Checking Backup Server Last Update...")
        Dim b As Boolean = False
        Dim bBackupServerOK As Boolean = False
        Dim sDays As String = ""
        ' bBackupServerOK, b and sDays are filled ByRef. When bBackupServerOK is True the reminder depends only on
        ' b. Otherwise the monthly manual backup reminder applies.
        BackupServer_CheckLastBackup(bBackupServerOK, b, sDays)
        If bBackupServerOK = True Then
            If b = True Then
                hide_splash()
                ' sDays is filled by BackupServer_CheckLastBackup and inserted into the message
                ' unchanged.
                Dim mdia As New diaMsgBox("It has been " & sDays & " days since your content was backed up.", _
                          "Backup Reminder", False, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                mdia.ShowDialog(Me)
                mdia.Close()
                mdia.Dispose()
                show_splash()
            End If
        Else
            Dim ToDay As Date
            Dim intMonth As Integer = 0

            ToDay = Now.Date
            intMonth = ToDay.Month

            ' The monthly reminder appears when the stored month differs from the current month
            ' and is not 0. A stored 3 in April shows it and stores 4, so it does not show again
            ' until May. A stored 0 shows nothing and stays 0.
            If glob_ProgramSettings.ManualBackupReminder_LastReminderShown <> intMonth And glob_ProgramSettings.ManualBackupReminder_LastReminderShown <> 0 Then
                ' Only the in-memory settings change here. SaveGlobProgramSettings, later in Load,
                ' writes the new month to disk.
                glob_ProgramSettings.ManualBackupReminder_LastReminderShown = intMonth
                hide_splash()
                Dim mdia As New diaManualBackup

                mdia.sBackupPath = glob_ProgramSettings.ClipDirectory
                mdia.ShowDialog(Me)
                mdia.Close()
                mdia.Dispose()

                show_splash()
            End If

        End If

        show_splash()
        log_dspl("Starting Performance Timer...")
        ' The performance monitor and the registry watcher below start only after devices, layouts
        ' and the UI exist.
        UcPerformance1.Running = True

        show_splash()
        log_dspl("Configuring RTD Sources")
        ReadGlobRTDSettings()
        InitExternalData()

        show_splash()
        log_dspl("Configuring XML Data Sources")
        InitStatCrew()

        show_splash()
        log_dspl("Starting registry refresh timer...")
        UcRegKeyWatcher1.Running = True

        log_dspl("Starting TCP Server...")
        ' The half-second pause blocks the UI thread after the servers start and before the
        ' remote-server clients are created and connected.
        setupTcpServer()
        Thread.Sleep(500)

        log_dspl("Load Remote Servers...")
        ReadGlobRemoteServerSettings()
        TCPClientList_Create()

        log_dspl("Connect Remote Servers...")
        TCPClientList_Connect()

        log_dspl("Load last button page...")
        ' Because ButtonPageLoadLastUsed returns False, this branch always runs. When *.btn pages
        ' exist, OpenButtonPage is called with an empty name; when none exist,
        ' ButtonPage_SaveAsNewName runs instead.
        If ButtonPageLoadLastUsed() = False Then
            hide_splash()
            If ButtonPageDoPagesExist() = True Then
                OpenButtonPage("")
            Else
                ButtonPage_SaveAsNewName()
            End If

        End If

        refreshMe()

        log_dspl("Save Settings...")
        ' Runs after every settings change made during startup, including the manual backup month.
        SaveGlobProgramSettings()

        log_dspl("Start Button Scheduler...")
        ' The scheduler, the clip property timers and the one-second heartbeat start last, after a
        ' button page has been opened or created.
        UcButtonScheduler1.tmrMain.Enabled = True
        StartClipPropertyTimers()
        '*** seems to be frreezing
        tmr1SecondHeatbeat.Enabled = True


        log_dspl("Running Startup Scripts...")
        ' Startup scripts from MediaDir run as the final working step, once the UI is fully built.
        Dim Scripts As New clsScripts(MediaDir)
        Scripts.RunStartupScripts()

        '*** "END"
        '*** remove splash
        fsplash.Close()
        ' From here on fsplash is Nothing. splash_dspl, show_splash and hide_splash then do
        ' nothing, but log_dspl would fail at its Refresh call.
        fsplash.Dispose()
        fsplash = Nothing

    End Sub

    ''' <summary>
    ''' Moves each stop-all button vertically to the matching group box of the first play control
    ''' and keeps its X position. If gbox_BV is at Y 120, btnHideAll_BG_Clips moves to Y 120. Does
    ''' nothing when ucPlayCntrl is Nothing or empty.
    ''' </summary>
    Private Sub AlignStopAllButtons()

        If ucPlayCntrl Is Nothing = False AndAlso ucPlayCntrl.Length > 0 Then
            UcStopAll1.btnHideAll_Live.Location = New Point(UcStopAll1.btnHideAll_Live.Location.X, ucPlayCntrl(0).gbox_Live.Location.Y)
            UcStopAll1.btnHideAll_BG_Clips.Location = New Point(UcStopAll1.btnHideAll_BG_Clips.Location.X, ucPlayCntrl(0).gbox_BV.Location.Y)
            UcStopAll1.btnHideAll_BG_Tmp.Location = New Point(UcStopAll1.btnHideAll_BG_Tmp.Location.X, ucPlayCntrl(0).gbox_BGBug.Location.Y)
            UcStopAll1.btnHideAll_FG_Tmp.Location = New Point(UcStopAll1.btnHideAll_FG_Tmp.Location.X, ucPlayCntrl(0).gbox_FGBug.Location.Y)
            UcStopAll1.btnHideAll_FG_Clips.Location = New Point(UcStopAll1.btnHideAll_FG_Clips.Location.X, ucPlayCntrl(0).gbox_NBV.Location.Y)


            '****************************************************************************************************************************************
            '*** generically set the mdia checkbox based on custom group box positions

            '*** find which group box has the lowest point
            Dim y As Integer = (ucPlayCntrl(0).gbox_NBV.Location.Y + ucPlayCntrl(0).gbox_NBV.Height)
            ' Places the checkbox so its bottom edge lines up with the bottom of gbox_NBV. A box
            ' at Y 300 with height 80 gives y = 380, so a checkbox 20 high goes to Y 360.
            UcStopAll1.chkStopRemotes.Location = New Point(UcStopAll1.chkStopRemotes.Location.X, y - UcStopAll1.chkStopRemotes.Height)

            '****************************************************************************************************************************************

        End If

    End Sub


    ''' <summary>
    ''' Each enabled layout is routed by the first of "gfx", "sdi" or "ndi" found in its trimmed,
    ''' lower-cased RenderToOutput, tested in that order. A layout matching none of them is skipped.
    ''' Returns at once when tmpLOCntnr or its Layouts is missing or empty.
    ''' </summary>
    Private Sub SetupOutputForEachLayout()
        If tmpLOCntnr Is Nothing Then Exit Sub
        If tmpLOCntnr.Layouts Is Nothing Then Exit Sub
        If tmpLOCntnr.Layouts.Length = 0 Then Exit Sub

        For Each Layout As cls3DDisplayLayout In tmpLOCntnr.Layouts
            If Layout Is Nothing = False Then 'NOT NEEDED
                If IsThisOutputEnabled(Layout) = True Then
                    If Layout.RenderToOutput.Trim.ToLower.Contains("gfx") Then
                        '*** preping output
                        '*** When you read the xml layout file, for each layout add an instance of a layer
                        '*** Add a program Window for the DVI window

                        'Prepare output
                        '*** Add the DVI Window here
                        INIT_DVI_Output()

                        Dim cdrSignIDX As Short = -1
                        ' Both arguments are the same variable at -1. RenderIndex receives -1,
                        ' which the gfx branch of the callee only logs, and the new sign index
                        ' comes back in cdrSignIDX.
                        INIT_AddSigns_Layers_Sections_FromLayout(Layout, cdrSignIDX, cdrSignIDX)

                    ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("sdi") Then
                        '*** preping output
                        '*** when you read the xml layout file, for each layout add an instance of a layer
                        '*** add a program window for the  window
                        'prepare output
                        '*** add the  window here

                        Dim strOUT_X As String = ""


                        ' The first of the digits 1 to 4 found in the name picks the SDI slot, so
                        ' "sdi 2" selects slot 2. If the resize fails, this layout is skipped and
                        ' the loop moves on to the next one.
                        If Layout.RenderToOutput.Trim.ToLower.Contains("1") = True Then
                            log_dspl("Setting SDI Output Resolution #1")
                            If INIT_ReSizeSDI_PgmForm("1") = False Then
                                log_dspl("[ERROR] Setting SDI #1 output Size")
                                Continue For
                            End If
                            strOUT_X = "SDI 1"

                        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("2") = True Then
                            log_dspl("Setting SDI Output Resolution #2")
                            If INIT_ReSizeSDI_PgmForm("2") = False Then
                                log_dspl("[ERROR] Setting SDI #2 output Size")
                                Continue For
                            End If
                            strOUT_X = "SDI 2"

                        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("3") = True Then
                            log_dspl("Setting SDI Output Resolution #3")
                            If INIT_ReSizeSDI_PgmForm("3") = False Then
                                log_dspl("[ERROR] Setting SDI #3 output size")
                                Continue For
                            End If
                            strOUT_X = "SDI 3"

                        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("4") = True Then
                            log_dspl("Setting SDI Output Resolution #4")
                            If INIT_ReSizeSDI_PgmForm("4") = False Then
                                log_dspl("[ERROR] Setting SDI #4 output size")
                                Continue For
                            End If
                            strOUT_X = "SDI 4"

                        End If

                        ' A name with an "sdi" match but no digit from 1 to 4 leaves strOUT_X
                        ' empty and ends the loop, so later layouts are not processed either.
                        If strOUT_X = "" Then Exit For '*** no more outputs

                        Dim indexRenderer As Short = -1
                        ' If adding the output fails, the failure is only shown and the loop
                        ' continues. After a successful add, a negative indexRenderer also ends
                        ' the loop; otherwise it becomes the RenderIndex the sign is bound to.
                        If INIT_addDecklinkVideoOut(strOUT_X, indexRenderer) = False Then
                            log_dspl("[ERROR] INIT_addDecklinkVideoOut FAILED")
                        Else
                            If indexRenderer < 0 Then Exit For '*** no more outputs
                            Dim cdrSignIDX As Short = -1
                            INIT_AddSigns_Layers_Sections_FromLayout(Layout, cdrSignIDX, indexRenderer)
                        End If

                    ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("ndi") Then
                        '*** preping output
                        '*** When you read the xml layout file, for each layout add an instance of a layer
                        '*** Add a program window for the NDI output
                        log_dspl("Adding NDI Output")

                        'Prepare output
                        '*** Add the NDI Window here
                        Dim sError As String = ""
                        ' INIT_NDI_Output reports problems through sError. Blank text means
                        ' nothing is logged, and non-blank text is logged as an error. This branch
                        ' does not call INIT_AddSigns_Layers_Sections_FromLayout itself.
                        INIT_NDI_Output(sError, Layout)
                        If sError.Trim = "" Then
                        Else
                            LOG.AddMSG(sError, True)
                        End If
                    End If
                End If
            End If 'NOTHING

        Next

        '***What we need to look for is
        '1. any DVI/GFX outputs -  there is only 1 of these, we need to make a form of the correct size puts it on screen 2 and set it as the .form for addDvi........
        '2. any sdi/Decklink outputs  - there are up to 4 of these, for each sdi decklink, create   a form as per the layout size, then for each layout call  addDecklink......
        '***using the correct sdi constant, between zero and 4
        'we basically call it as many times as we have outputs. If you have fewer than 4, it returns -1
        '
        '***Your slideshow initialization code should probably be in the bit where you are setting up the layout for each output.
        '*** The video output device is the same as the DVI/GFX

    End Sub

    ''' <summary>
    ''' Sizes the graphics program form and adds it as a program window only when some layout names
    ''' GFX. SetupOutputForEachLayout calls this once for each gfx layout, so with several such
    ''' layouts the window is added again each time.
    ''' </summary>
    Private Sub INIT_DVI_Output()
        If IsOutputUsedInLayout("GFX") = True Then

            ' The form is sized and placed before its handle goes to mvp.AddProgramWindow.
            SetDVIFormSize()
            '*** ADD VIDEO OUTPUT DEVICE
            INIT_Add_DVI_PGMWindow()
        End If



    End Sub

    ''' <summary>
    ''' Case-insensitive substring test over all layouts, whether enabled or not. "gfx" becomes
    ''' "GFX" and matches a RenderToOutput of "Gfx Main". Returns False for an empty OutputDesc or
    ''' when there are no layouts, and stops at the first match.
    ''' </summary>
    Private Function IsOutputUsedInLayout(ByVal OutputDesc As String) As Boolean
        'OutputDesc = "GFX", "SDI", "NDI"
        If tmpLOCntnr Is Nothing Then Return False
        If tmpLOCntnr.Layouts Is Nothing Then Return False
        If tmpLOCntnr.Layouts.Length <= 0 Then Return False
        If OutputDesc = "" Then Return False

        OutputDesc = OutputDesc.Trim.ToUpper

        Dim out As Boolean = False
        For Each lay As cls3DDisplayLayout In tmpLOCntnr.Layouts
            If lay Is Nothing = False Then
                If lay.RenderToOutput.Trim.ToUpper.Contains(OutputDesc) = True Then
                    out = True
                    Exit For
                End If
            End If
        Next

        Return out
    End Function

    ''' <summary>
    ''' Has three outcomes. If the calculation succeeds and a second monitor is found, the form is
    ''' shown, turned black and moved to the computed bounds. If it succeeds without a monitor, the
    ''' form is hidden and the case is only logged. If it fails, a modal error is shown and the form
    ''' is hidden.
    ''' </summary>
    Private Sub SetDVIFormSize()
        Dim programwindowSize As Rectangle
        Dim MonitorFound As Boolean = False


        If CalculateProgramWindowSize(programwindowSize, MonitorFound) = True Then
            LOG.AddMSG("Calculation of GFX program windows location and or size returned TRUE", False)
            LOG.AddMSG("2nd GFX Monitor found = " & MonitorFound.ToString, False)
            If MonitorFound = True Then
                LOG.AddMSG("GFX Program form size has been calculated to be " & programwindowSize.Size.ToString & " Location = " & programwindowSize.Location.ToString, False)
                ' When the size already matches, nothing changes, including location, color and
                ' visibility.
                If _DVI_Form.Size <> programwindowSize.Size Then
                    _DVI_Form.Show()
                    _DVI_Form.BackColor = System.Drawing.Color.Black
                    _DVI_Form.Location = programwindowSize.Location
                    _DVI_Form.Size = programwindowSize.Size
                    _DVI_Form.Refresh()
                End If
            Else
                LOG.AddMSG("2nd Monitor was not connected. Hiding.", True)
                _DVI_Form.Hide()
            End If
        Else
            LOG.AddMSG("Error during calculation of GFX program windows location and or size. GFX Layouts will NOT be loaded.", True)
            Dim mdia As New diaMsgBox("Your layout has displays rendered on the graphics card, yet a second monitor was not found. Please connect and restart Launchpad.", _
                                          "Graphics Output Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            mdia.ShowDialog(Me)
            mdia.Close()
            mdia.Dispose()
            _DVI_Form.Hide()
        End If
    End Sub


    ''' <summary>
    ''' Passes the form handle as a 64-bit value together with the UseVSynch setting. The index
    ''' returned by mvp is logged and returned, but INIT_DVI_Output discards it.
    ''' </summary>
    Private Function INIT_Add_DVI_PGMWindow() As Short

        Dim ProgramWindow As Short = -99
        LOG.AddMSG("mvp.AddProgramWindow DVI.Handle " & _DVI_Form.Handle.ToInt64.ToString, False)

        ProgramWindow = mvp.AddProgramWindow(_DVI_Form.Handle.ToInt64, glob_ProgramSettings.UseVSynch)
        LOG.AddMSG("  mvp.AddProgramWindow Returned " & ProgramWindow.ToString, False)

        Return ProgramWindow
    End Function

    ''' <summary>
    ''' Creates a sign the size of the layout surface, names it, adds its layers, sections and
    ''' background color, then binds it to the output named in RenderToOutput. signIndex is
    ''' overwritten with the new index for the caller. Returns False before creating anything when
    ''' RenderToOutput is blank or the output is disabled. Returns True otherwise, even when
    ''' setSignName or setRendererBkColor fail, since those failures are only logged.
    ''' </summary>
    Private Function INIT_AddSigns_Layers_Sections_FromLayout(ByVal Layout As cls3DDisplayLayout, ByRef signIndex As Short, ByVal RenderIndex As Short) As Boolean
        LOG.AddMSG("Adding Sign from Layout: Type= " & Layout.RenderToOutput & " Using RenderIndex " & RenderIndex.ToString, False)
        '***************************************************************
        If Layout Is Nothing Then
            LOG.AddMSG("Layout is NULL", True)
            Return False
        End If
        If Layout.RenderToOutput.Trim.ToLower = "" Then
            LOG.AddMSG("RenderToOutput is NULL", True)
            Return False
        End If
        If IsThisOutputEnabled(Layout) = False Then
            LOG.AddMSG("RenderToOutput target is not enabled", True)
            Return False
        End If
        '**********************************************************************************
        signIndex = mvp.AddSign(CUInt(Layout.SurfaceSize.Width), CUInt(Layout.SurfaceSize.Height))
        LOG.AddMSG("  mvp.AddSign Returned signIndex " & signIndex.ToString, False)
        LOG.AddMSG("mvp.SetSignName: idx[" & signIndex.ToString & "] Name [" & Layout.SurfaceName & "]", False)
        If mvp.setSignName(signIndex, Layout.SurfaceName) = False Then
            LOG.AddMSG("mvp.SetSignName: FALSE", True)
        End If
        '******************************************************************************************************************************************
        INIT_AddAllLayersAndSections(signIndex, Layout)

        '*** This is setting the DEFAULT background color of the layout/view. The background color of the forms themselves is set in THE LAYOUT COMPOSER
        '*** WARNING, IF EACH OUTPUT IS DIFFERENT LAYOUTS, THE SAME CODE MAY NO LONGER APPLY AND/OR THE COLOR MAY HAVE TO BE SET AFTER THE 
        '*** WARNING, DVI WINDOW IS ADDED
        INIT_SetSignBKColor(signIndex, Layout)

        '************************************************************************************************************************************************

        If Layout.RenderToOutput.Trim.ToLower.Contains("gfx") = True Then
            ' The gfx path needs only the sign index; RenderIndex is not used here.
            INIT_DVI_SetPGMWindow(signIndex)

        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("sdi") = True Then

            'DEBUG
            LOG.AddMSG("setRendererBkColor for SDI RenderIndex " & RenderIndex.ToString, False)

            '*** sets the transparent color to black


            '*** renderIndex (2nd param) - identifies which sdi out we have. 0= sdi[1], 1=sdi[2], 2=sdi[3], 3=[sdi4] (not [4] because we're not indexing on 0
            If mvp.setRendererBkColor(RenderIndex, 0, 0, 0, 0) = False Then
                LOG.AddMSG("setRendererBkColor Returned FALSE for SDI RenderIndex " & RenderIndex.ToString, True)
            End If

            ' The sign is bound to the SDI renderer only after the renderer background has been
            ' set.
            INT_SDI_setVideoOutRenderer(signIndex, RenderIndex)

        ElseIf Layout.RenderToOutput.Trim.ToLower.Contains("ndi") = True Then

            'DEBUG
            LOG.AddMSG("setRendererBkColor for NDI RenderIndex " & RenderIndex.ToString, False)

            ' Color.Transparent has alpha 0 with red, green and blue at 255, so the ndi renderer
            ' gets white at zero alpha, not the all-zero value passed on the SDI path.
            Dim colorx As Color = Color.Transparent

            '*** renderIndex (2nd param) - identifies which output we have
            If mvp.setRendererBkColor(RenderIndex, colorx.R, colorx.G, colorx.B, colorx.A) = False Then
                LOG.AddMSG("setRendererBkColor Returned FALSE for NDI RenderIndex " & RenderIndex.ToString, True)
            End If

            ' Same order as SDI: the background is set first, then the sign is bound to the
            ' renderer.
            INT_NDI_setVideoOutRenderer(signIndex, RenderIndex)

        End If

        Return True


    End Function


End Class
