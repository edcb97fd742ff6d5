' Startup sequence for the main form plus the helpers it calls. The Load handler reads settings,
' validates the license, picks and prepares the media folder, builds outputs, program windows and
' buttons, and starts servers and timers. Progress goes through log_dspl and splash_dspl to both
' the log and the splash label. The content-folder search fills the shared myContentFolders list
' that setMediaDir then picks from. The order matters: MediaDir must be settled before the
' subfolder, backup-cleanup and script steps that take it as their root. The splash form is
' disposed and set to Nothing at the end, after which the splash helpers do nothing.
Imports Bulb
Imports APNG
Imports IxmeVik.modGlobals
Imports RemoteXmitVideo
Imports DxPlay
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports PC_VolumeControl.frmPCSound
Imports IxmeVik.UCTouchCommands
Imports System.Net.Sockets
Imports System.Xml


Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


#Region "[Splash screen Helper Functions]"
    ''' <summary>
    ''' Reports True as soon as either this form or the mvp object is disposed or being disposed, so
    ''' long-running work can stop before touching a dead control; it returns False only when all
    ''' four checks pass.
    ''' </summary>
    Public Function aborting() As Boolean

        If Me.IsDisposed = True Then
            Return True
        ElseIf Me.Disposing = True Then
            Return True
        End If

        If mvp.IsDisposed = True Then
            Return True
        ElseIf mvp.Disposing = True Then
            Return True
        End If

        Return False

    End Function
    ''' <summary>
    ''' Sends one status message to the log and to the splash label, so startup steps need a single
    ''' call for both.
    ''' </summary>
    Private Sub log_dspl(ByVal msg As String)

        LOG.AddMSG(msg)
        splash_dspl(msg)

    End Sub
    ''' <summary>
    ''' The guards are needed because Load closes the splash and sets fsplash to Nothing at its end;
    ''' later callers then get a silent no-op instead of an exception. Update forces an immediate
    ''' repaint because the UI thread stays busy during startup and would not otherwise redraw the
    ''' label.
    ''' </summary>
    Private Sub splash_dspl(ByVal msg As String)

        If fsplash Is Nothing Then Exit Sub
        If fsplash.IsDisposed = True Then Exit Sub

        fsplash.lblStatus.Text = msg
        fsplash.lblStatus.Update()


    End Sub
    ''' <summary>
    ''' Guarded like splash_dspl so it is harmless once the splash has been released.
    ''' </summary>
    Private Sub hide_splash()

        If fsplash Is Nothing Then Exit Sub
        If fsplash.IsDisposed = True Then Exit Sub

        fsplash.Hide()

    End Sub
    ''' <summary>
    ''' Same guards as hide_splash; used to bring the splash back after a step that may show its own
    ''' dialogs.
    ''' </summary>
    Private Sub show_splash()

        If fsplash Is Nothing Then Exit Sub
        If fsplash.IsDisposed = True Then Exit Sub

        fsplash.Show()

    End Sub
#End Region

    ''' <summary>
    ''' Returns False only when no displays are configured; a failure in OpenVideoDevices is
    ''' reported on the log and splash but still returns True, so startup continues without those
    ''' devices.
    ''' </summary>
    Private Function setupVideoInputDevices() As Boolean

        If modGlobals.Displays Is Nothing Then

            LOG.AddMSG("Displays() is NOTHING", True)
            Return False

        ElseIf modGlobals.Displays.Length <= 0 Then

            LOG.AddMSG("Displays().length is < 0", True)
            Return False

        End If

        ' Video devices are opened only outside mini mode, followed by a one-second pause before
        ' control returns to Load.
        If modGlobals.glob_ProgramSettings.MiniMode = False Then

            log_dspl("OpenVideoDevices...")

            If OpenVideoDevices() = False Then

                LOG.AddMSG("Error opening SDI device for DVI Output", True)

                splash_dspl("Error opening SDI device for DVI Output...")
                refreshMe()


            End If

            Thread.Sleep(1000)

        End If

        Return True

    End Function
    ''' <summary>
    ''' The first server always starts; the second starts only when the program is not in mini mode
    ''' and switcher mode is both supported and enabled, the same three-part test Load uses for live
    ''' previews and the preview-format timer.
    ''' </summary>
    Private Sub setupTcpServer()

        LOG.AddMSG("Starting TCP Server - Remotes & API", False)
        splash_dspl("Starting TCP Server 1...")
        IntExternalControl()

        If glob_ProgramSettings.MiniMode = False And glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then

            LOG.AddMSG("Starting TCP Server - IOS App", False)
            splash_dspl(">Starting TCP Server2 ...")
            IntExternalControl2()

        End If

    End Sub
    ''' <summary>
    ''' Clearing the caption here also removes any output-setup error text Load placed in it
    ''' earlier. The result is False when auto-load is off, no page is stored, the file is missing,
    ''' or OpenButtonPage fails; True only when the page opened.
    ''' </summary>
    Private Function loadLastUsedButtonPage() As Boolean

        Me.Text = ""
        If glob_ProgramSettings.AutoLoadLastUsedBtnPage = False Then Return False

        If glob_ProgramSettings.LastUsedBtnPage = "" Then Return False

        LOG.AddMSG("Loading last used button page: " & modGlobals.glob_ProgramSettings.LastUsedBtnPage)

        If File.Exists(glob_ProgramSettings.LastUsedBtnPage) = False Then Return False

        splash_dspl("Loading Last Button Page...")

        If OpenButtonPage(glob_ProgramSettings.LastUsedBtnPage) = False Then Return False
        Return True

    End Function
    ''' <summary>
    ''' The startup steps run in a fixed order: settings, license, media folder, outputs, program
    ''' windows, buttons, inputs, then servers and timers. Each step logs its progress through
    ''' log_dspl.
    ''' </summary>
    Private Sub frmUI_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim bFilterSettingsProper As Boolean = False

        LOG.AddMSG(" ")
        LOG.AddMSG("[DEBUG] App Starting @ " & Now.ToString)
        LOG.AddMSG("[DEBUG] Version" & Application.ProductVersion.ToString)

        'struct file exists load
        If ReadGlobProgramSettings() = False Then

            If Me Is Nothing Then Exit Sub
            If Me.IsDisposed Then Exit Sub

            Using diaM As New diaMsgBox("There was an ERROR reading the Program settings", "Settings Read Error", True, True, False, True, False)
                diaM.ShowDialog()
                diaM.Dispose()
            End Using

            Exit Sub

        End If

        ' This flag is set only after a successful read, so other code can tell a real settings
        ' load from defaults.
        glob_ProgramSettings.SettingsWereLoadedProperly = True

        ReadGlobRemoteServerSettings()

        ' Mini mode caps the allowed sign index at 2; the full mode keeps whatever value the field
        ' already holds.
        If glob_ProgramSettings.MiniMode Then

            _MaxAllowedSignIndex = 2

        End If

        fsplash.Show()
        fsplash.RefreshMe()

        ' Pumps messages for three seconds so the splash stays painted and responsive while it is
        ' visible; a plain Sleep would freeze it.
        Dim dt As Date = Now

        While Now < dt.AddSeconds(3)
            Application.DoEvents()
        End While

        glob_Debug = glob_ProgramSettings.Debug

        log_dspl("Checking System Name")
        CheckForSystemName()

        log_dspl("Starting license validation")

        'check license before opening
        If LicenseEULACheck() = False Then

            hide_splash()
            End

        Else

            show_splash()
            ' A temporary license adds a further three-second pause with the splash shown.
            If glob_ProgramSettings.SoftwareTempLicense <> "" Then Thread.Sleep(3000)

            LOG.AddMSG("License is Valid, Checking last time called home.")

            ' The call home happens at most once per calendar day. For example, if
            ' LastCallHomeDate holds yesterday's date it runs now; if it holds today's date only
            ' the log line is written.
            If Now.Date <> glob_ProgramSettings.LastCallHomeDate Then
                LOG.AddMSG("We have NOT called home today. Attempting call")
                log_dspl("Checking Servers..")
                CheckForSystemName()

                myClsUnlock.CallHome()

            Else
                LOG.AddMSG("We have called home today.")
            End If


        End If

        Dim bFoundUpdater As Boolean = False

        log_dspl("Checking Windows Update..")
        ' The service is disabled only after stopping it succeeds; each failure is logged as an
        ' error and startup continues either way.
        If IsWindowsUpdateRunning() Then

            LOG.AddMSG("Windows Update is enabled. Attempt to disable.", True)
            If StopUpdateService() Then
                If DisableUpdateService() Then
                    LOG.AddMSG("frmUI->DisableUpdateService successful")
                Else
                    LOG.AddMSG("frmUI->DisableUpdateService RETURNED FALSE", True)
                End If


            Else
                LOG.AddMSG("frmUI->StopUpdateService RETURNED FALSE", True)
            End If


        End If

        'Set media directories
        log_dspl("Setting Media Folders...")

        ' The splash is hidden around setMediaDir because that method can open modal dialogs for
        ' naming or choosing a content folder.
        hide_splash()
        setMediaDir()
        show_splash()

        'Build media subfolders
        log_dspl("Building Sub Folders...")
        ' Runs after setMediaDir so the headshot folders are created under the folder just chosen.
        BuildSubFolders(MediaDir)

        ReadGlobSDISettings()
        VerifyCaptureCard()

        log_dspl("Purging old button page archives...")
        ' Runs after setMediaDir so only archives under the chosen content folder are checked.
        CleanOldButtonPageBackups(MediaDir)

        log_dspl("Running Startup Scripts...")

        ' The script runner gets the chosen media folder; the reference is dropped right after the
        ' startup scripts finish.
        Dim myScripts As New clsScripts(MediaDir)
        myScripts.RunStartupScripts()
        myScripts = Nothing

        'Load Layout
        log_dspl("Loading Layout...")
        ReadLayoutToLayoutContainer("")
        Me.Update()

        Dim ret As String = ""

        log_dspl("Adding DVI/DP Output..")
        ret = ""
        ' Output setup failures do not stop startup; any message they return is shown in the form
        ' caption instead.
        If SetupDVIOutputConnector(ret) = False Then
            If ret.Trim <> "" Then
                Me.Text = ret
            End If

        End If

        log_dspl("Adding SDI Outputs...")
        Dim retSDI As String = ""
        If setupSDIOutputConnectors(retSDI) = False Then
            If retSDI.Trim <> "" Then
                Me.Text = retSDI
            End If
        End If


        log_dspl("Adding Program Windows")
        ' Program windows are added after the DVI/DP and SDI outputs have been set up.
        AddPGMWindows()

        log_dspl("Setting Program Windows...")
        AddSigns_AddSections_SetPGMWindow()

        log_dspl("Requesting transitions and curves..")

        RequestTransitions_Curves()


        log_dspl("Getting capture capabilities...")
        GetCaptureCardCapabilities()

        log_dspl("Building Media Buttons...")
        BuildUCMediaBtns()

        'build external button controls
        log_dspl("Building buttons...")
        InstanceCLSButtons()

        setupUI()
        ' The form is shown before video inputs are opened, so the window is visible while devices
        ' initialise.
        Me.Show()
        refreshMe()

        setupVideoInputDevices()

        If glob_ProgramSettings.MiniMode = False And glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then

            log_dspl("Loading Live Previews...")
            LoadLivePreviews()

        End If


        If glob_ProgramSettings.MiniMode = False And glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then

            log_dspl("Selecting Input 1 for switcher input...")
            ' When switcher mode is active, input 1 is selected with a cut right after the live
            ' previews load.
            setSwitcherInput("1", "Cut")

        End If

        log_dspl("Reading Brightness Color Settings...")
        glob_ReadBrightnessColorSettings()

        splash_dspl("")

        hide_splash()

        'check upgrade
        UpgradeReminder()

        If glob_ProgramSettings.MiniMode = False Then
            If glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then
                ' The preview-format timer runs only with switcher mode supported and enabled, and
                ' never in mini mode.
                tmrGetPreviewVideoFormat.Enabled = True
            End If
        End If


        ' The publish menu item is visible only while a debugger is attached.
        tsmPublish.Visible = Debugger.IsAttached

        AdminLogin()

        LOG.AddMSG("Testing Remote Servers", False)
        Test_Remote_Servers()

        LOG.AddMSG("Checking Filter Settings", False)
        ' VerifyWindowsHacks fills the flag through its argument; the warning dialog appears when
        ' the flag comes back True.
        VerifyWindowsHacks(bFilterSettingsProper)

        If bFilterSettingsProper Then

            Dim diaM As New diaMsgBox("WARNING: Critical system settings are not set properly" & Chr(13) & Chr(10) & "Please contact ObraVia tech support as soon as possible", "Registry settings not optimal", True, False, False, False, False)
            diaM.ShowDialog(Me)
            diaM.Close()
            diaM.Dispose()

        End If

        LOG.AddMSG("Checking Backup Server Last Update", False)
        ' The backup check runs only when a backup server is configured; the helper fills bCheck
        ' and the day count shown in the reminder.
        If glob_ProgramSettings.BackupServerExists Then

            Dim bCheck As Boolean = False
            Dim nDays As String = ""

            BackupServer_CheckLastBackup(bCheck, nDays)
            If bCheck = True Then

                Dim diaM As New diaMsgBox("It has been " & nDays & " days since your content was backed up.", "Backup Reminder", False, True, False, True, False)
                diaM.ShowDialog(Me)
                diaM.Close()
                diaM.Dispose()

            End If

        End If


        LOG.AddMSG("Starting Performance Timer", False)
        UcPerformance1.Running = True

        log_dspl("Configuring RTD Sources")
        LOG.AddMSG("Configuring RTD Sources", False)
        ' RTD settings are read before InitExternalData so the external data sources start with
        ' them.
        ReadGlobRTDSettings()
        InitExternalData()

        log_dspl("Configuring XML Data Sources")
        LOG.AddMSG("Configuring XML Data Sources", False)
        InitStatCrew()


        LOG.AddMSG("Starting registry refresh timer", False)
        splash_dspl("Reading Registry...")
        UcRegKeyWatcher1.Running = True

        LOG.AddMSG("Starting TCP Server", False)
        setupTcpServer()

        ' Loading the last page comes after the TCP servers start; its return value is not used
        ' here.
        loadLastUsedButtonPage()

        refreshMe()


        ' After this point fsplash is Nothing, so every later call to the splash helpers does
        ' nothing.
        fsplash.Close()
        fsplash.Dispose()
        fsplash = Nothing

        ' Saves settings so changes made during startup, such as a new ClipDirectory or a reset
        ' LastUsedBtnPage, persist.
        SaveGlobProgramSettings()


        ' The button scheduler and clip property timers start last, once every control they drive
        ' has been built.
        UcButtonScheduler1.tmrMain.Enabled = True
        StartClipPropertyTimers()

    End Sub
    ''' <summary>
    ''' Enables the background and foreground clip property timers on every play control; an empty
    ''' or missing array leaves all timers untouched.
    ''' </summary>
    Private Sub StartClipPropertyTimers()

        If ucPlayCntrl Is Nothing OrElse ucPlayCntrl.Length = 0 Then Return

        For n As Integer = 0 To ucPlayCntrl.Length - 1
            ucPlayCntrl(n).tmrBGClipProperties.Enabled = True
            ucPlayCntrl(n).tmrFGClipProperties.Enabled = True
        Next

    End Sub
    ''' <summary>
    ''' Sizes the form, applies the mini or pro show/hide set, arranges the elements, selects panel
    ''' 1, then sizes the button panels, in that order.
    ''' </summary>
    Private Sub setupUI()

        SetupUISize()
        If glob_ProgramSettings.MiniMode Then
            HideUIelements_miniMode()
        Else
            ShowUIelements_ProMode()
        End If

        ArrangeUIElements()

        SetPanelByRbtn(1)
        SetupButtonPanelSizes()

    End Sub
    ''' <summary>
    ''' Depth-first walk under sDir that adds every folder holding the root marker file to
    ''' myContentFolders, creating the list on the first hit. A folder that holds the marker is
    ''' still searched, so nested content roots are found too.
    ''' </summary>
    Private Sub ContentDirectorySearch(sDir As String)

        Try


            Dim bMediaDirFound As Boolean = False

            Dim fileInfo As System.IO.FileInfo = Nothing
            Dim systemFile As String

            For Each currentFolder As String In IO.Directory.GetDirectories(sDir)
                Try


                    ' Folder paths containing "$" are skipped along with everything below them.
                    If currentFolder.Contains("$") Then
                        'do nothing
                    Else

                        For Each systemFile In System.IO.Directory.GetFiles(currentFolder, "_LaunchpadRoot.sys")
                            fileInfo = New System.IO.FileInfo(systemFile)

                            If myContentFolders Is Nothing Then
                                myContentFolders = New List(Of String)
                                myContentFolders.Add(fileInfo.DirectoryName.ToString)

                            Else
                                myContentFolders.Add(fileInfo.DirectoryName.ToString)

                            End If

                            fileInfo = Nothing


                        Next

                        ContentDirectorySearch(currentFolder)

                    End If


                Catch ex As Exception
                    ' An error inside one folder, such as denied access, is logged and the walk
                    ' moves on to the next sibling folder.
                    If ex IsNot Nothing Then LOG.AddMSG(ex.Message, True)
                End Try

            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Ensures a trailing backslash, then creates headshots\home and headshots\visitor under the
    ''' media folder; CreateDirectory also creates the missing headshots parent.
    ''' </summary>
    Private Sub BuildSubFolders(ByVal sMediaDir As String)

        If sMediaDir.EndsWith("\") = False Then sMediaDir = sMediaDir & "\"

        If System.IO.Directory.Exists(sMediaDir & "headshots\home") = False Then _
            System.IO.Directory.CreateDirectory(sMediaDir & "headshots\home")

        If System.IO.Directory.Exists(sMediaDir & "headshots\visitor") = False Then _
            System.IO.Directory.CreateDirectory(sMediaDir & "headshots\visitor")

    End Sub
    ''' <summary>
    ''' Sets MediaDir and ClipDirectory. A stored ClipDirectory that exists wins outright.
    ''' Otherwise, when MediaDir is still the default root, the user names a first folder (default
    ''' "Content"), which is created under the system name and marked as a content root. Every
    ''' marked folder on drive D is then collected; one result is used directly, several bring up a
    ''' chooser.
    ''' </summary>
    Private Sub setMediaDir()

        If Directory.Exists(glob_ProgramSettings.ClipDirectory) Then
            MediaDir = glob_ProgramSettings.ClipDirectory
        Else


            If modGlobals.MediaDir = "D:\LaunchpadContent" _
                Or modGlobals.MediaDir = "D:\LaunchpadContent\" Then
                'create a folder for content
                Dim sName As String = "Content"


                Using diaM As New diaMsgBox("Please Enter a name for your first content folder" & vbCrLf & _
                                            "Example: 'Football', 'training', 'Default'", "Enter Folder Name", True, False, True, False, False)
                    Dim ret As DialogResult = diaM.ShowDialog(Me)

                    ' Only an OK or Yes answer with non-blank text replaces the default name, and
                    ' the text is cleaned for use in a path.
                    If ret = DialogResult.OK Or ret = DialogResult.Yes Then
                        If diaM.txtPassword.Text.Trim <> "" Then
                            sName = diaM.txtPassword.Text.Trim
                            sName = CleanString4Paths(sName)

                        End If

                    End If

                    diaM.Close()
                    diaM.Dispose()

                End Using


                MediaDir = modGlobals.MediaDir & "\" & modGlobals.glob_ProgramSettings.SystemName & "\" & sName & "\"
                modGlobals.glob_ProgramSettings.ClipDirectory = MediaDir

                If Directory.Exists(MediaDir) = False Then

                    System.IO.Directory.CreateDirectory(MediaDir)

                End If

                ' The marker file lets ContentDirectorySearch find this folder on later starts;
                ' the stream is disposed at once so the file is not left locked.
                File.Create(MediaDir & "_LaunchpadRoot.sys").Dispose()

            End If

        End If
        'find other media directories
        ContentDirectorySearch("D:\")

        ' The list is created only when a marker is found, so Nothing means no content folder
        ' exists and the earlier choice stands.
        If myContentFolders Is Nothing Then Exit Sub

        If myContentFolders.Count > 1 Then
            Dim sLastUsed As String = ""

            If modGlobals.glob_ProgramSettings IsNot Nothing Then
                If modGlobals.glob_ProgramSettings.ClipDirectory IsNot Nothing Then
                    sLastUsed = modGlobals.glob_ProgramSettings.ClipDirectory
                End If

            End If


            Dim ret As DialogResult = Windows.Forms.DialogResult.None

            Using selContent As New diaSelectContentDirectory(myContentFolders, sLastUsed)

                ret = selContent.ShowDialog(Me)
                ' MediaDir takes the dialog's selection before the result is checked, so each
                ' non-OK branch below assigns it again.
                modGlobals.MediaDir = selContent.sSelectedFolder
                selContent.Close()
                selContent.Dispose()

            End Using

            If ret = DialogResult.OK Then

                If modGlobals.MediaDir.Trim <> "" Then
                    If modGlobals.MediaDir.EndsWith("\") = False Then
                        modGlobals.MediaDir = modGlobals.MediaDir & "\"
                    End If

                    ' Switching to a different folder clears LastUsedBtnPage, since that page path
                    ' belongs to the old folder. For example, "D:\A\" to "D:\B\" clears it, while
                    ' choosing the same folder keeps it.
                    If modGlobals.glob_ProgramSettings.ClipDirectory <> modGlobals.MediaDir Then
                        'reset button page
                        modGlobals.glob_ProgramSettings.LastUsedBtnPage = ""

                    End If

                    modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir

                Else

                    ' A blank selection falls back to the stored ClipDirectory, or, when none is
                    ' stored, to the default root plus the system name.
                    If modGlobals.glob_ProgramSettings IsNot Nothing Then

                        If modGlobals.glob_ProgramSettings.ClipDirectory IsNot Nothing Then
                            If Not String.IsNullOrEmpty(modGlobals.glob_ProgramSettings.ClipDirectory) Then
                                modGlobals.MediaDir = modGlobals.glob_ProgramSettings.ClipDirectory
                            Else
                                modGlobals.MediaDir = "D:\launchpadContent\" & modGlobals.glob_ProgramSettings.SystemName & "\"
                                modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir
                            End If

                        Else
                            modGlobals.MediaDir = "D:\launchpadContent\" & modGlobals.glob_ProgramSettings.SystemName & "\"
                            modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir

                        End If

                    Else
                        modGlobals.MediaDir = "D:\launchpadContent\" & modGlobals.glob_ProgramSettings.SystemName & "\"
                        modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir

                    End If


                End If


            Else

                ' Any answer other than OK uses the same fallback as a blank selection.
                If modGlobals.glob_ProgramSettings IsNot Nothing Then

                    If modGlobals.glob_ProgramSettings.ClipDirectory IsNot Nothing Then
                        If Not String.IsNullOrEmpty(modGlobals.glob_ProgramSettings.ClipDirectory) Then
                            modGlobals.MediaDir = modGlobals.glob_ProgramSettings.ClipDirectory
                        Else
                            modGlobals.MediaDir = "D:\launchpadContent\" & modGlobals.glob_ProgramSettings.SystemName & "\"
                            modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir
                        End If

                    Else
                        modGlobals.MediaDir = "D:\launchpadContent\" & modGlobals.glob_ProgramSettings.SystemName & "\"
                        modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir

                    End If

                Else
                    modGlobals.MediaDir = "D:\launchpadContent\" & modGlobals.glob_ProgramSettings.SystemName & "\"
                    modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir

                End If

            End If

        Else

            ' A single found folder is used without asking and gets a trailing backslash before
            ' being stored.
            If myContentFolders(0) IsNot Nothing Then
                modGlobals.MediaDir = myContentFolders(0)
                If modGlobals.MediaDir.EndsWith("\") = False Then modGlobals.MediaDir = modGlobals.MediaDir & "\"

                modGlobals.glob_ProgramSettings.ClipDirectory = modGlobals.MediaDir

            End If

        End If

    End Sub
    ''' <summary>
    ''' Looks in the ButtonPages subfolder. Current pages (".btn") are kept; files whose extension
    ''' is numeric count as archives and go to the recycle bin once their last write is more than
    ''' 365 days old.
    ''' </summary>
    Private Sub CleanOldButtonPageBackups(ByVal MDir As String)

        If MDir.EndsWith("\") = False Then MDir = MDir & "\"
        MDir = MDir & "ButtonPages"

        If Directory.Exists(MDir) Then
            For Each fle As String In System.IO.Directory.GetFiles(MDir)
                Dim info As New FileInfo(fle)

                'dont delete the current page
                If fle.Trim.ToLower.EndsWith(".btn") = False Then

                    If info.Extension.Trim.ToLower <> ".btn" Then

                        ' For example, "Game.btn.3" has extension ".3", which IsNumeric accepts,
                        ' so it is treated as an archive.
                        If IsNumeric(info.Extension) Then
                            'this is a button page
                            'delete if more than 1 year

                            Dim oFiledate As Date = File.GetLastWriteTime(fle)
                            Dim oTS1 As New TimeSpan(oFiledate.Ticks)
                            Dim oTS2 As New TimeSpan(Now.Ticks)
                            ' Age is the difference in ticks between now and the last write. A
                            ' file written 400 days ago gives TotalDays of 400, which is over 365,
                            ' so it is deleted; one written 200 days ago is kept.
                            Dim oTS As TimeSpan = oTS2.Subtract(oTS1)

                            If oTS.TotalDays > 365 Then
                                'delete
                                LOG.AddMSG("Removing old ButtonPage Archive [" & fle & "]")
                                log_dspl("Removing Archive [" & info.Name & "]")
                                My.Computer.FileSystem.DeleteFile(fle, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)

                            End If
                        End If

                    End If

                End If
                ' Messages are pumped after each file so the splash keeps repainting during a long
                ' folder.
                Application.DoEvents()
            Next
        End If

    End Sub
    ''' <summary>
    ''' Returns a List(Of String) typed as Object, so callers must cast it. The list stops at the
    ''' first name lookup that fails: with four devices and a failure at index 2, only two names
    ''' come back.
    ''' </summary>
    Private Function getCaptureDeviceName()

        Dim myDevs As New List(Of String)
        myDevs.Clear()

        Dim nDevs As Object = mvp.GetNumCaptureDevices

        ' nDevs is late-bound; a count of zero or less skips the loop and returns an empty list.
        For n As Integer = 0 To nDevs - 1
            Dim sDeviceAlias As String = ""
            Dim bSuccess As Boolean = False

            bSuccess = mvp.GetCaptureDeviceName(CShort(n), sDeviceAlias)

            If bSuccess = False Then Exit For

            myDevs.Add(sDeviceAlias)

        Next

        Return myDevs

    End Function
    ''' <summary>
    ''' Runs only when displays exist. Curves load only after transitions succeed; either failure
    ''' shows the same dialog.
    ''' </summary>
    Private Sub RequestTransitions_Curves()

        If modGlobals.Displays IsNot Nothing Then
            If modGlobals.Displays.Length > 0 Then

                Me.Text = ">Loading/Reading Transitions and Curves..."
                refreshMe()

                If LoadTransitions() = False Then

                    Me.Text = ">Failed to extract transitions!"

                    If Me Is Nothing Then Exit Sub
                    If Me.IsDisposed Then Exit Sub

                    Using diaMsg As New diaMsgBox("LaunchPad could not startup properly. Suggest restart LaunchPad.", "Failed to extract transitions and curves!", True, False, False, True, False)

                        Dim ret As DialogResult = diaMsg.ShowDialog(Me)
                        diaMsg.Close()
                        diaMsg.Dispose()

                        ' OK or Yes closes the form unless a debugger is attached, in which case
                        ' startup goes on; any other answer also goes on.
                        If ret = Windows.Forms.DialogResult.OK Or ret = Windows.Forms.DialogResult.Yes Then
                            If Debugger.IsAttached Then

                                'go on

                            Else
                                bConfirmFormClose = False
                                Me.Close()
                                Exit Sub

                            End If


                        Else

                            Exit Sub

                        End If

                    End Using

                Else

                    If LoadCurves() = False Then

                        Me.Text = ">Failed to extract Curves!"

                        If Me Is Nothing Then Exit Sub
                        If Me.IsDisposed Then Exit Sub

                        Using diaMsg As New diaMsgBox("LaunchPad could not startup properly. Suggest restart LaunchPad.", "Failed to extract transitions and curves!", True, False, False, True, False)

                            Dim ret As DialogResult = diaMsg.ShowDialog(Me)
                            diaMsg.Close()
                            diaMsg.Dispose()

                            If ret = Windows.Forms.DialogResult.OK Or ret = Windows.Forms.DialogResult.Yes Then
                                If Debugger.IsAttached Then

                                    'go on

                                Else
                                    ' Cleared before Close, as in the transitions branch above.
                                    bConfirmFormClose = False

                                    Me.Close()
                                    Exit Sub

                                End If

                            Else
                                Exit Sub

                            End If

                        End Using

                    End If


                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Opens at most numDevs devices from the start of the name list. For example, three names and
    ''' numDevs = 2 open the first two.
    ''' </summary>
    Private Sub OpenCaptureDevices(ByVal numDevs As Integer)

        Dim alias_names As New List(Of String)
        alias_names = CType(getCaptureDeviceName(), List(Of String))

        For n As Integer = 0 To alias_names.Count - 1
            If n < numDevs Then
                Dim dev_name As Object = alias_names.Item(n)
                Dim bSuccess As Boolean = False

                ' Each device is opened with the same fixed argument values, differing only in its
                ' alias name; the UI is refreshed after every attempt.
                bSuccess = mvp.openVideoDevice2(CShort(0), CShort(0), CStr(dev_name), False, CShort(0), 11)

                refreshMe()


            End If

        Next

    End Sub

End Class
