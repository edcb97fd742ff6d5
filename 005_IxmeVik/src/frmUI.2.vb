' Drives the main window's startup: frmUI_Load checks admin rights and the program settings, then
' runs licensing, media folder, output device, layout, UI, network and backup steps one after
' another on the UI thread, reporting each step through the splash window. The layout read into
' tmpLOCntnr is the state the later steps share: SetupOutputForEachLayout turns each enabled
' layout into a GFX, SDI or NDI program output, and the display classes, play controls and
' stop-all buttons are built from it afterwards. The splash helpers do nothing when the splash is
' missing or disposed, so logging keeps working after the splash is released at the end of
' loading. The fields at the end hold one program window per output, each with its render index,
' plus the network send worker and its command queue.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports AxMVPLAY25Lib
Imports System.Threading
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports IxmeVik.cls3DLayoutContainer
Imports System.Xml
Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Media
Imports DX
Imports Microsoft.Win32
Imports Nauck.WindowsError
Imports MySql.Data.MySqlClient
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Management
Imports IxmeVik.clsDisplayRender
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports IxmeVik.clsScripts
Imports Launchpad
Imports IxmeVik.frmTemplate
Imports frmVideoPlayer = IxmeVik.frmVideoPlayer
Imports System.Uri
Imports System.ServiceProcess
Imports System.Environment
Imports System.Net.Mail
Imports bulb


Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the constructor to the first frmUI created; later instances leave it pointing at that
    ''' first one.
    ''' </summary>
    Public Shared LiveUI As frmUI = Nothing
    ''' <summary>
    ''' Starts at -1, a value that cannot be a valid array index.
    ''' </summary>
    Private iSelectedButtonTagNumber As Integer = -1
    Private WithEvents tmrLicenseCheck As New Windows.Forms.Timer
    Private myMonitors As New Display_Settings.Display_Settings
    Public bConfirmFormClose As Boolean = True
    Public bRestartNeeded As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Only the first instance registers itself, so a second frmUI never replaces the shared
        ' reference.
        If LiveUI Is Nothing Then
            LiveUI = Me
        End If
    End Sub

    ''' <summary>
    ''' Returns True when this form or the mvp control is disposed or being disposed, so callers can
    ''' stop work on a window that is going away.
    ''' </summary>
    Public Function aborting() As Boolean
        ' Or evaluates both sides, so IsDisposed and Disposing are both read every time.
        If Me.IsDisposed() Or Me.Disposing Then
            Return True
        End If
        If Me.mvp.IsDisposed() Or Me.mvp.Disposing Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Every message goes to LOG. While the splash still exists it is also shown again and its
    ''' status label updated, so a log_dspl call made after hide_splash makes the splash visible
    ''' again.
    ''' </summary>
    Private Sub log_dspl(ByVal msg As String)
        LOG.AddMSG(msg)
        If fsplash IsNot Nothing Then
            show_splash()
            splash_dspl(msg)
            ' Refresh repaints at once, because frmUI_Load runs on the UI thread and no paint
            ' messages are handled until it returns.
            fsplash.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Sets the splash status text without showing the splash and without writing to LOG.
    ''' </summary>
    Private Sub splash_dspl(ByVal msg As String)
        If fsplash IsNot Nothing Then
            If fsplash.IsDisposed = False Then
                fsplash.lblStatus.Text = msg
                ' Update forces the label to repaint now, for the same reason as in log_dspl: the
                ' message loop is busy inside the Load handler.
                fsplash.lblStatus.Update()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The hide and show helpers below are no-ops once fsplash is Nothing or disposed, which is its
    ''' state after frmUI_Load finishes.
    ''' </summary>
    Private Sub hide_splash()
        If fsplash IsNot Nothing Then
            If fsplash.IsDisposed = False Then fsplash.Hide()
        End If
    End Sub
    Private Sub show_splash()
        If fsplash IsNot Nothing Then
            If fsplash.IsDisposed = False Then fsplash.Show()
        End If
    End Sub

    ''' <summary>
    ''' Created with the form and shown during frmUI_Load. It is closed, disposed and set to Nothing
    ''' at the end of a successful load.
    ''' </summary>
    Private WithEvents fsplash As New splsh_Launchpad
    Private WithEvents splWorking As New SplashWorking
    Private myTemplateEditor As New frmTemplate
    ''' <summary>
    ''' _splashIsShowing guards against showing the working splash twice. The label is reset to
    ''' "WORKING..." only on the call that actually shows it.
    ''' </summary>
    Private Sub show_working_splash()
        If splWorking IsNot Nothing Then
            If splWorking.IsDisposed = False Then
                If _splashIsShowing = False Then
                    _splashIsShowing = True
                    splWorking.Show()
                    splWorking.lblWorking.Text = "WORKING..."
                    splWorking.lblWorking.Refresh()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Hides only when the flag says the working splash is visible, then clears the flag so the
    ''' next show_working_splash can show it again.
    ''' </summary>
    Private Sub hide_working_splash()
        If splWorking IsNot Nothing Then
            If splWorking.IsDisposed = False Then
                If _splashIsShowing = True Then
                    splWorking.Hide()
                    _splashIsShowing = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when Displays is Nothing or empty. A failure to open the input devices is
    ''' logged and shown on the splash, but the function still returns True.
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

        ' For every model other than MINI the input devices are opened, followed by a one-second
        ' pause.
        If glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.MINI Or _
            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG Then
            log_dspl("OpenVideoDevices...")

            If INIT_OpenVideoInputDevices() = False Then
                LOG.AddMSG("Error opening SDI device for Output", True)

                splash_dspl("Error opening SDI device for Output...")
                refreshMe()
            End If
            ' Blocks the UI thread for one second after the open attempt, whether or not it
            ' succeeded.
            System.Threading.Thread.Sleep(1000)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Starts the first TCP listener on every call. The second one starts only when the model is
    ''' not MINI and at least one output device is in inline mode.
    ''' </summary>
    Private Sub setupTcpServer()
        'ALWAYS setup background listener for main UI handlers
        LOG.AddMSG("Starting TCP Server - Remotes & API")
        splash_dspl("Starting TCP Server 1...")
        IntExternalControl()

        'Setup background listener for secondary UI window
        If (glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.MINI) And _
        glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
            LOG.AddMSG("Starting TCP Server - IOS App")
            splash_dspl(">Starting TCP Server2 ...")
            IntExternalControl2()
        End If
    End Sub

    ''' <summary>
    ''' Clears the form caption and always returns False, so frmUI_Load always goes on to open an
    ''' existing page or create a new one.
    ''' </summary>
    Private Function ButtonPageLoadLastUsed() As Boolean
        Me.Text = ""
        Return False
    End Function

    ''' <summary>
    ''' Returns True when the ButtonPages folder under MediaDir holds at least one *.btn file. A
    ''' missing folder, a failed listing or no matches all give False.
    ''' </summary>
    Private Function ButtonPageDoPagesExist() As Boolean
        Dim CurrentBtnPageDir As String = MediaDir
        ' Adds the trailing separator only if it is missing, so "D:\Media" and "D:\Media\" both
        ' give "D:\Media\ButtonPages".
        If CurrentBtnPageDir.EndsWith("\") = False Then
            CurrentBtnPageDir += "\"
        End If
        CurrentBtnPageDir += "ButtonPages"
        If Directory.Exists(CurrentBtnPageDir) = False Then Return False

        Dim lstButtonPages As String()
        Dim bError As Boolean = False
        lstButtonPages = Nothing
        Try
            ' With a three-letter extension pattern, Directory.GetFiles also matches longer
            ' extensions that begin with it, such as ".btnx".
            lstButtonPages = (System.IO.Directory.GetFiles(CurrentBtnPageDir, "*.btn"))
        Catch ex As Exception
            bError = True
        End Try

        If bError = True Then Return False

        If lstButtonPages Is Nothing Then Return False
        If lstButtonPages.Length <= 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Startup runs in a fixed order because later steps read what earlier ones set up. For
    ''' example, output settings and device names come before the layout, the layout comes before
    ''' outputs and controls, and play controls come before the stop-all buttons are aligned. If the
    ''' settings cannot be read, an error dialog is shown and the handler returns without doing
    ''' anything else.
    ''' </summary>
    Private Sub frmUI_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        LOG.AddMSG(" ")
        LOG.AddMSG("\\\ App Starting @ " + Now.ToString + " \\\")
        LOG.AddMSG("Version" + Application.ProductVersion.ToString)

        ' End stops the process at once, without running the form's closing events.
        If glob_IsAppRunningAsAdmin() = False Then
            MsgBox("Please ensure LaunchPad is running with Administrator privileges.")
            End
        End If

        If ReadGlobProgramSettings() = False Then
            If Not Me Is Nothing Then ' let the main application console know too
                If Not Me.IsDisposed Then
                    Using dia As New diaMsgBox("There was an ERROR reading the Program settings", "Settings Read Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                        dia.ShowDialog()
                        dia.Dispose()
                    End Using
                    modGlobals.LOG.AddMSG("There was an ERROR reading the Program settings", True)
                    Exit Sub
                End If
            End If
        Else
            ' we have a valid settings file
            glob_ProgramSettings.SettingsWereLoadedProperly = True

            LOG.AddMSG("Debugging is " + glob_ProgramSettings.Debug.ToString)
            glob_Debug = glob_ProgramSettings.Debug

            fsplash.Show()
            fsplash.RefreshMe()
            refreshMe()
            ' Holds the splash on screen for three seconds, blocking the UI thread.
            Thread.Sleep(3000)
            log_dspl("Checking System Name")
            ' Around this call and several later ones the splash is hidden first and shown again
            ' afterwards.
            hide_splash()
            CheckForSystemName()
            show_splash()

            log_dspl("Starting license validation")
            hide_splash()
            ' A failed license or EULA check ends the process immediately with End.
            If Not LicenseEULACheck() Then End

            show_splash()

            ' if the current license is a temporary one.. give them another few seconds to understand they are using a temporary license
            If glob_ProgramSettings.SoftwareTempLicense <> "" Then
                System.Threading.Thread.Sleep(3000)
            End If

            ' With no model set, the license is requested from the server. If the server reports
            ' it killed, the form is closed and the process ends.
            If glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.NOT_SET Then
                hide_splash()
                Dim bLicenseKilled As Boolean
                GetLicenseFromServer(bLicenseKilled)
                show_splash()

                If bLicenseKilled = True Then
                    Me.Close()
                    End
                End If
            End If

            LOG.AddMSG("License is Valid.")
            hide_splash()

            Dim SystemName As String
            LOG.AddMSG("Checking System Name..")
            ' CheckForSystemName is called a second time here, and this time its returned name is
            ' logged.
            SystemName = CheckForSystemName()
            LOG.AddMSG("System Name = " + SystemName)
            show_splash()

            LOG.AddMSG("Calling Home for License and Warranty Info..")
            myClsUnlock.CallHome()

            log_dspl("Setting Media Folders...")
            hide_splash()
            setMediaDir()
            show_splash()

            log_dspl("Building Sub Folders...")
            BuildSubFolders(MediaDir)

            log_dspl("Purging old button page archives...")
            CleanOldButtonPageBackups(MediaDir)

            log_dspl("Loading Output Settings...")
            Read_OutputSettings()

            log_dspl("Setting I/O Device Names...")
            Dim strDeviceNames As String = String.Empty
            ' strDeviceNames is filled by the call. Its emptiness decides below whether the SDI
            ' outputs are assigned or cleared, and whether input discovery and capability queries
            ' run.
            INIT_GetInstalledCaptureCards(strDeviceNames)
            LOG.AddMSG("Installed Device Name: " + strDeviceNames)
            If String.IsNullOrEmpty(strDeviceNames) = False Then
                glob_OutputSettings.AssignDecklinkOutputDevices(strDeviceNames)
                glob_OutputSettings.AssignDecklinkInputDevices(strDeviceNames)
            Else
                LOG.AddMSG("No device names were returned from Decklink. Removing SDI Output.", True)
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
            ' The output settings are saved on both paths, so a cleared SDI configuration is
            ' written as well.
            SaveGlobOutputSettingsFile()

            If String.IsNullOrEmpty(strDeviceNames) = False Then
                log_dspl("Search for available input devices...")

                CreateListOfAvailableInputDevices()
            Else
                log_dspl("No Input devices found. Skip.")
            End If

            If String.IsNullOrEmpty(strDeviceNames) = False Then
                log_dspl("Getting capture capabilities...")
                GetCaptureCardCapabilities(strDeviceNames)  'We want capture card capabilities here.
            Else
                log_dspl("No capture devices found. Skip capabilities.")
            End If

            log_dspl("Loading Layout...")

            ' Fills tmpLOCntnr. SetupOutputForEachLayout, CreateDisplayClasses and
            ' Create_ucPlayCtrl_UI all read it, so it must run before them.
            ReadLayoutToLayoutContainer("")

            Me.Update()

            log_dspl("Create Outputs from Layout...")

            SetupOutputForEachLayout()

            ' We can create the display generate classes for each window. 
            log_dspl("Creating display classes..")
            CreateDisplayClasses(tmpLOCntnr)

            log_dspl("Requesting transitions and curves..")
            RequestTransitions_Curves()

            log_dspl("Read Brightness Profiles..")
            glob_ReadBrightnessColorSettings()

            log_dspl("Configure UI Elements...")
            setup_UI()
            ' The main form is shown while loading continues, so the steps below run with the UI
            ' visible.
            Me.Show()
            refreshMe()

            log_dspl("Configure UI Controls...")
            Create_ucPlayCtrl_UI(tmpLOCntnr)

            log_dspl("Building Media Buttons...")

            ' Drop is enabled on the ten panels before the media buttons are added to them.
            Panel1.AllowDrop = True
            Panel2.AllowDrop = True
            Panel3.AllowDrop = True
            Panel4.AllowDrop = True
            Panel5.AllowDrop = True
            Panel6.AllowDrop = True
            Panel7.AllowDrop = True
            Panel8.AllowDrop = True
            Panel9.AllowDrop = True
            Panel10.AllowDrop = True

            Setup_4_AddUCMediaBtns_NEW()

            ' Needs the play controls created by Create_ucPlayCtrl_UI, because it aligns to the
            ' group boxes of the first one.
            AlignStopAllButtons()

            log_dspl("Building button classes...")
            InstanceCLSButtons()

            log_dspl("Configure Video Inputs...")
            ' Input devices are set up only when at least one output device is in inline mode.
            If (glob_OutputSettings.AreAnyDevicesIn_InLineMode = True) Then
                INIT_setupVideoInputDevices()
            End If

            log_dspl("Process Live Previews...")
            ' Live previews load only for PRO_3G or PRO_4k models that have an inline device. The
            ' same condition gates the default switcher input and the preview format timer below.
            If (glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Or _
                glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k) AndAlso _
                glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
                show_splash()
                log_dspl("Loading Live Previews...")
                INIT_LoadLivePreviews()
            End If

            show_splash()
            log_dspl("Configure Default Live Input...")
            If (glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Or _
                glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k) AndAlso _
                glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
                log_dspl("Selecting First Input for default switcher input...")
                ' The first available input name decides the default. Its digits are tested from 1
                ' to 4, so "Input 2" selects "2", while "Input 12" selects "1" because "1" is
                ' tested first.
                If Not glob_OutputSettings Is Nothing Then
                    If Not glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then
                        If glob_OutputSettings.lstAvailableInputDeviceNames.Count > 0 Then
                            If glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("1") Then
                                setSwitcherInput("1", "Cut")
                            ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("2") Then
                                setSwitcherInput("2", "Cut")
                            ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("3") Then
                                setSwitcherInput("3", "Cut")
                            ElseIf glob_OutputSettings.lstAvailableInputDeviceNames(0).Contains("4") Then
                                setSwitcherInput("4", "Cut")
                            End If
                        End If
                    End If
                End If
            End If

            hide_splash()

            hide_splash()
            UpgradeReminder()

            show_splash()
            If (glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G Or _
                glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k) AndAlso _
                glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
                tmrGetPreviewVideoFormat.Enabled = True
            End If

            ' The publish menu item is visible only while a debugger is attached.
            tsmPublish.Visible = Debugger.IsAttached

            hide_splash()
            log_dspl("Check for Admin Login..")
            AdminLogin()
            show_splash()


            show_splash()
            log_dspl("Checking Windows Update..")
            ' The service is disabled only if stopping it succeeded first. Each failure is logged
            ' and startup continues.
            If IsWindowsUpdateRunning() = True Then
                LOG.AddMSG("Windows Update is enabled. Attempt to disable.", True)
                If StopUpdateService() = True Then
                    If DisableUpdateService() = True Then
                        LOG.AddMSG("frmUI->DisableUpdateService successful")
                    Else
                        LOG.AddMSG("frmUI->DisableUpdateService RETURNED FALSE", True)
                    End If
                Else
                    LOG.AddMSG("frmUI->StopUpdateService RETURNED FALSE", True)
                End If
            End If

            ' The registry check runs for every model except NOT_SET and CG. A True result from
            ' VerifyWindowsHacks shows a warning dialog with the splash hidden.
            If glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.NOT_SET And _
                glob_ProgramSettings.LaunchPadVersion <> clsProgramSettings.LaunchPad_Models.CG Then
                log_dspl("Checking Filter Settings..")
                Dim bResult As Boolean = False
                VerifyWindowsHacks(bResult)

                If bResult = True Then
                    hide_splash()
                    Dim diaMsgBoximg As New diaMsgBox _
                        ("WARNING: Critical system settings are not set properly" & vbCrLf & "Please contact ObraVia tech support as soon as possible", _
                         "Registry settings not optimal", True, False, False, False, False, 1.0, diaMsgBox.FontSize.Font_16)
                    diaMsgBoximg.ShowDialog(Me)
                    diaMsgBoximg.Close()
                    diaMsgBoximg.Dispose()
                End If
            End If


            log_dspl("Checking Backup Server Last Update...")
            Dim bBackupOverdue As Boolean = False
            Dim bBackupServerOK As Boolean = False
            Dim strDaysSinceLastBackup As String = ""
            ' The three values are filled in by the call. An overdue backup on a reachable server
            ' shows the day count from strDaysSinceLastBackup, and an unreachable server falls
            ' through to the monthly manual reminder.
            BackupServer_CheckLastBackup(bBackupServerOK, bBackupOverdue, strDaysSinceLastBackup)
            If bBackupServerOK = True Then
                If bBackupOverdue = True Then
                    hide_splash()

                    Dim diaMsgBoximg As New diaMsgBox _
                        ("It has been " & strDaysSinceLastBackup & " days since your content was backed up.", _
                         "Backup Reminder", False, True, False, True, False, 1.0, diaMsgBox.FontSize.Font_16)
                    diaMsgBoximg.ShowDialog(Me)
                    diaMsgBoximg.Close()
                    diaMsgBoximg.Dispose()
                    show_splash()
                End If
            Else
                Dim currentMonth As Integer = Now.Date.Month
                ' The manual reminder appears at most once per calendar month and never while the
                ' stored month is 0. For example, a stored 3 checked in month 5 shows the dialog
                ' and stores 5, so it does not appear again until month 6.
                If glob_ProgramSettings.ManualBackupReminder_LastReminderShown <> currentMonth And glob_ProgramSettings.ManualBackupReminder_LastReminderShown <> 0 Then
                    glob_ProgramSettings.ManualBackupReminder_LastReminderShown = currentMonth
                    hide_splash()
                    Dim dia As New diaManualBackup
                    dia.sBackupPath = glob_ProgramSettings.ClipDirectory
                    dia.ShowDialog(Me)
                    dia.Close()
                    dia.Dispose()
                    show_splash()
                End If
            End If

            show_splash()
            log_dspl("Starting Performance Timer...")
            ' The performance and registry watcher controls start only after the outputs and data
            ' sources above are configured.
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

            log_dspl("Getting Local IPs...")
            ' Must come before setupTcpServer.
            GetLocalIPAddresses()

            log_dspl("Starting TCP Server...")
            setupTcpServer()

            log_dspl("Load Remote Servers...")
            ReadGlobRemoteServerSettings()

            ' The client list is created from the remote server settings read just above, and then
            ' the clients are connected.
            TCPClientList_Create()

            log_dspl("Connect Remote Servers...")
            TCPClientList_Connect()

            log_dspl("Load last button page...")
            ' ButtonPageLoadLastUsed always returns False, so this branch always runs. It opens a
            ' page when .btn files exist and otherwise asks for a new page name.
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
            ' Saves after every step in this method that can change glob_ProgramSettings,
            ' including the reminder month set above.
            SaveGlobProgramSettings()

            log_dspl("Start Button Scheduler...")
            UcButtonScheduler1.tmrMain.Enabled = True

            log_dspl("Start Clip Property Timers...")
            StartClipPropertyTimers()

            log_dspl("Start Mouse Position Timers...")
            tmr1SecondHeatbeat.Enabled = True

            log_dspl("Running Startup Scripts...")
            Dim scpt As New clsScripts(MediaDir)
            scpt.RunStartupScripts()

            ' From here on fsplash is Nothing. The splash helpers become no-ops and log_dspl only
            ' writes to LOG.
            fsplash.Close()
            fsplash.Dispose()
            fsplash = Nothing

            LOG.AddMSG("\\\ Form Load Complete. \\\")
        End If

    End Sub

    Private Sub GetLocalIPAddresses()
        Dim nics As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
        Dim x As Integer = 0
        For x = 0 To nics.Length - 1
            Dim curNic As System.Net.NetworkInformation.NetworkInterface
            curNic = nics(x)

            If curNic.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then

                If curNic.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback Then
                    For Each curNicAdrInfo As Net.NetworkInformation.UnicastIPAddressInformation In _
                        curNic.GetIPProperties.UnicastAddresses
                        If curNicAdrInfo.Address.AddressFamily = AddressFamily.InterNetwork Then
                            glob_lstLocalIPAddresses.Add(curNicAdrInfo.Address.ToString)
                        End If
                    Next
                End If
            End If
        Next x

    End Sub

    ''' <summary>
    ''' Keeps each stop-all button's X position and moves it to the Y of the matching group box in
    ''' the first play control. Nothing happens when ucPlayCntrl is Nothing or empty.
    ''' </summary>
    Private Sub AlignStopAllButtons()
        If ucPlayCntrl Is Nothing = False Then
            If ucPlayCntrl.Length = 0 Then Exit Sub

            UcStopAll1.btnHideAll_Live.Location = New Point(UcStopAll1.btnHideAll_Live.Location.X, ucPlayCntrl(0).gbox_Live.Location.Y)
            UcStopAll1.btnHideAll_BG_Clips.Location = New Point(UcStopAll1.btnHideAll_BG_Clips.Location.X, ucPlayCntrl(0).gbox_BV.Location.Y)
            UcStopAll1.btnHideAll_BG_Tmp.Location = New Point(UcStopAll1.btnHideAll_BG_Tmp.Location.X, ucPlayCntrl(0).gbox_BGBug.Location.Y)
            UcStopAll1.btnHideAll_FG_Tmp.Location = New Point(UcStopAll1.btnHideAll_FG_Tmp.Location.X, ucPlayCntrl(0).gbox_FGBug.Location.Y)
            UcStopAll1.btnHideAll_FG_Clips.Location = New Point(UcStopAll1.btnHideAll_FG_Clips.Location.X, ucPlayCntrl(0).gbox_NBV.Location.Y)

            ' Bottom-aligns the checkbox with gbox_NBV. For example, Y 300 and height 120 give
            ' NG_Y 420, and a checkbox 20 high is placed at Y 400.
            Dim NG_Y As Int32 = ucPlayCntrl(0).gbox_NBV.Location.Y + ucPlayCntrl(0).gbox_NBV.Height
            UcStopAll1.chkStopRemotes.Location = New Point(UcStopAll1.chkStopRemotes.Location.X, NG_Y - UcStopAll1.chkStopRemotes.Height)
        End If
    End Sub

    ''' <summary>
    ''' Each enabled layout is routed by a trimmed, lower-cased substring of RenderToOutput. "gfx"
    ''' is tested first, then "sdi", then "ndi", so a name containing both "gfx" and "sdi" is
    ''' treated as GFX.
    ''' </summary>
    Private Sub SetupOutputForEachLayout()
        Dim layout As cls3DDisplayLayout
        If tmpLOCntnr Is Nothing Then Exit Sub
        If tmpLOCntnr.Layouts Is Nothing Then Exit Sub
        If tmpLOCntnr.Layouts.Length = 0 Then Exit Sub

        For Each layout In tmpLOCntnr.Layouts
            If layout Is Nothing = False Then
                If IsThisOutputEnabled(layout) Then
                    If layout.RenderToOutput.Trim.ToLower.Contains("gfx") Then
                        ' Runs once for each GFX layout. Signs, layers and sections are then added
                        ' with -1 passed for both layer arguments.
                        INIT_DVI_Output()

                        Dim layer As Short = -1
                        INIT_AddSigns_Layers_Sections_FromLayout(layout, layer, layer)

                    ElseIf layout.RenderToOutput.Trim.ToLower.Contains("sdi") Then
                        Dim strSDI_str As String = ""
                        ' The first digit found among 1 to 4 picks the SDI output. If resizing
                        ' that output's program form fails, only this layout is skipped.
                        If layout.RenderToOutput.Trim.ToLower.Contains("1") Then
                            log_dspl("Setting SDI Output Resolution #1")
                            If INIT_ReSizeSDI_PgmForm("1") = False Then
                                log_dspl("[ERROR] Setting SDI #1 output Size")
                                Continue For

                            Else
                                strSDI_str = "SDI 1"
                            End If

                        ElseIf layout.RenderToOutput.Trim.ToLower.Contains("2") Then
                            log_dspl("Setting SDI Output Resolution #2")
                            If INIT_ReSizeSDI_PgmForm("2") = False Then
                                log_dspl("[ERROR] Setting SDI #2 output Size")
                                Continue For
                            Else
                                strSDI_str = "SDI 2"
                            End If

                        ElseIf layout.RenderToOutput.Trim.ToLower.Contains("3") Then
                            log_dspl("Setting SDI Output Resolution #3")
                            If INIT_ReSizeSDI_PgmForm("3") = False Then
                                log_dspl("[ERROR] Setting SDI #3 output size")
                                Continue For
                            Else
                                strSDI_str = "SDI 3"
                            End If

                        ElseIf layout.RenderToOutput.Trim.ToLower.Contains("4") Then
                            log_dspl("Setting SDI Output Resolution #4")
                            If INIT_ReSizeSDI_PgmForm("4") = False Then
                                log_dspl("[ERROR] Setting SDI #4 output size")
                                Continue For
                            Else
                                strSDI_str = "SDI 4"
                            End If
                        End If

                        ' An "sdi" output without a digit from 1 to 4 ends the loop, so no layout
                        ' after it gets an output.
                        If strSDI_str = "" Then Exit For

                        Dim SDI_LayerNum As Short = -1
                        ' SDI_LayerNum is filled by the call. A failed add skips this layout,
                        ' while a successful add that gives a negative layer ends the whole loop.
                        If INIT_addDecklinkVideoOut(strSDI_str, SDI_LayerNum) = False Then
                            log_dspl("[ERROR] INIT_addDecklinkVideoOut FAILED")
                            Continue For
                        Else
                            If SDI_LayerNum < 0 Then Exit For

                            'Add signs/layers/sections here
                            Dim layer As Short = -1
                            INIT_AddSigns_Layers_Sections_FromLayout(layout, layer, SDI_LayerNum)

                        End If

                    ElseIf layout.RenderToOutput.Trim.ToLower.Contains("ndi") Then
                        log_dspl("Adding NDI Output")
                        Dim strError As String = ""
                        ' strError is filled by the call. Only a non-blank value is logged, and it
                        ' does not stop the loop.
                        INIT_NDI_Output(strError, layout)
                        If strError.Trim <> "" Then
                            LOG.AddMSG(strError, True)
                        End If
                    End If
                End If
            End If
        Next 'layout
    End Sub

    ''' <summary>
    ''' Sizes and registers the graphics-card program window only when some layout renders to GFX.
    ''' The window handle returned by INIT_Add_DVI_PGMWindow is not used here.
    ''' </summary>
    Private Sub INIT_DVI_Output()
        If IsOutputUsedInLayout("GFX") = True Then
            SetDVIFormSize()
            INIT_Add_DVI_PGMWindow()
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive substring match against every layout's RenderToOutput. For example, "gfx"
    ''' matches "GFX 1". An empty description, or no layouts at all, gives False.
    ''' </summary>
    Private Function IsOutputUsedInLayout(ByVal OutputDesc As String) As Boolean
        If tmpLOCntnr Is Nothing Then Return False
        If tmpLOCntnr.Layouts Is Nothing Then Return False
        If tmpLOCntnr.Layouts.Length <= 0 Then Return False
        If OutputDesc = "" Then Return False

        OutputDesc = OutputDesc.Trim.ToUpper

        Dim lay As cls3DDisplayLayout : Dim bFoundLayout As Boolean = False
        For Each lay In tmpLOCntnr.Layouts
            If lay Is Nothing = False Then
                If lay.RenderToOutput.Trim.ToUpper.Contains(OutputDesc) Then
                    bFoundLayout = True
                    Exit For
                End If
            End If
        Next

        Return bFoundLayout
    End Function

    ''' <summary>
    ''' Uses the rectangle and second-monitor flag from CalculateProgramWindowSize. The form is
    ''' moved and resized only when a second monitor exists and the size differs. It is hidden when
    ''' no second monitor is found or when the calculation fails, and a failure also shows an error
    ''' dialog.
    ''' </summary>
    Private Sub SetDVIFormSize()
        Dim bIs2ndMonConnected As Boolean = False
        Dim rectCalculatedSize As Rectangle
        If CalculateProgramWindowSize(rectCalculatedSize, bIs2ndMonConnected) = True Then
            LOG.AddMSG("Calculation of GFX program windows location and or size returned TRUE")
            LOG.AddMSG("2nd GFX Monitor found = " + bIs2ndMonConnected.ToString)

            If bIs2ndMonConnected = True Then
                LOG.AddMSG("GFX Program form size has been calculated to be " + rectCalculatedSize.Size.ToString + " Location = " + rectCalculatedSize.Location.ToString)

                If _DVI_Form.Size <> rectCalculatedSize.Size Then
                    ' The form is shown before it is moved and resized.
                    _DVI_Form.Show()
                    _DVI_Form.BackColor = Color.Black 'this will help with the flickering
                    _DVI_Form.Location = rectCalculatedSize.Location
                    _DVI_Form.Size = rectCalculatedSize.Size
                    _DVI_Form.Refresh()
                End If
            Else
                LOG.AddMSG("2nd Monitor was not connected. Hiding.", True)
                _DVI_Form.Hide()
            End If
        Else
            LOG.AddMSG("Error during calculation of GFX program windows location and or size. GFX Layouts will NOT be loaded.", True)
            Dim dia As New diaMsgBox("Your layout has displays rendered on the graphics card, yet a second monitor was not found. Please connect and restart Launchpad.", "Graphics Output Error", True, True, False, True, False, 1, diaMsgBox.FontSize.Font_16)
            dia.ShowDialog(Me)
            dia.Close()
            dia.Dispose()

            _DVI_Form.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Holds the graphics-card program window. Unlike the SDI and NDI forms it is not declared
    ''' WithEvents.
    ''' </summary>
    Private _DVI_Form As New frmProgramWindow
    ''' <summary>
    ''' There is one program window per SDI and NDI output. Each render index starts at -1.
    ''' </summary>
    Private WithEvents _SDI1_Form As New frmProgramWindow
    Private _SDI1_Form_RenderIndex As Int32 = -1
    Private WithEvents _SDI2_Form As New frmProgramWindow
    Private _SDI2_Form_RenderIndex As Int32 = -1
    Private WithEvents _SDI3_Form As New frmProgramWindow
    Private _SDI3_Form_RenderIndex As Int32 = -1
    Private WithEvents _SDI4_Form As New frmProgramWindow
    Private _SDI4_Form_RenderIndex As Int32 = -1

    Private WithEvents _NDI1_Form As New frmProgramWindow
    Private _NDI1_Form_RenderIndex As Int32 = -1
    Private WithEvents _NDI2_Form As New frmProgramWindow
    Private _NDI2_Form_RenderIndex As Int32 = -1
    Private WithEvents _NDI3_Form As New frmProgramWindow
    Private _NDI3_Form_RenderIndex As Int32 = -1
    Private WithEvents _NDI4_Form As New frmProgramWindow
    Private _NDI4_Form_RenderIndex As Int32 = -1


    ''' <summary>
    ''' Registers _DVI_Form's window handle, passed as a 64-bit value, with mvp together with the
    ''' VSync setting and two numeric arguments. The Short returned by mvp is logged and returned
    ''' unchanged.
    ''' </summary>
    Private Function INIT_Add_DVI_PGMWindow() As Short

        LOG.AddMSG("mvp.AddProgramWindow DVI.Handle " + _DVI_Form.Handle.ToInt64.ToString)
        Dim mvpWin As Short
        mvpWin = mvp.AddProgramWindow3(_DVI_Form.Handle.ToInt64, glob_ProgramSettings.UseVSynch, 60000, 1001)
        LOG.AddMSG("  mvp.AddProgramWindow Returned " + mvpWin.ToString)

        Return mvpWin
    End Function

    ''' <summary>
    ''' Read and written only by show_working_splash and hide_working_splash, to keep the working
    ''' splash's visibility in step with its Show and Hide calls.
    ''' </summary>
    Private _splashIsShowing As Boolean = False
    Private _uiShuttingDown As Boolean = False

    Private WithEvents myClsUnlock As New clsUnlock
    Private _PreloadTimeOutValMs As Int32 = 5000

    Private WithEvents bgNetSend As BackgroundWorker = New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Queue(Of T) is not thread-safe by itself, so any access shared between bgNetSend and the UI
    ''' thread needs a common lock such as queueLock.
    ''' </summary>
    Private netCommandQueue As Queue(Of clsExternalTcpCmd) = New System.Collections.Generic.Queue(Of clsExternalTcpCmd)
    Private queueLock As New Object
    Private _RedrawDataTemplateIsBusy As Boolean = False
End Class
