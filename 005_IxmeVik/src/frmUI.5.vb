' Runs the main form's startup checks and shutdown, including admin login, 3D layout loading,
' opening live camera inputs, license and EULA checks, backup-age checks, DirectShow registry
' checks, update-service control and closing the form. ReadLayoutToLayoutContainer fills the
' shared field tmpLOCntnr, and INIT_OpenVideoInputDevices reads it, so the layout must be loaded
' before cameras are opened. Most routines report results through return values, ByRef flags or
' shared globals such as glob_AdminFeaturesLocked, and they log each step through the shared LOG
' object. FormClosing stops the servers, timers and controls in a fixed order and then disposes
' LOG, so any later logging in this class must check LOG for Nothing first.
Imports System.Runtime.InteropServices
Imports System.IO
Imports Newtonsoft.Json
Imports WebSocketSharp
Imports System.Threading
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Text

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


#Region "Admin Login"
    ''' <summary>
    ''' Runs only when a non-blank admin password is stored; with no password the lock flag and menu
    ''' items are left untouched. Features are locked first and unlocked only when the entered text
    ''' matches the decrypted stored password exactly.
    ''' </summary>
    Private Sub AdminLogin()
        LOG.AddMSG("Admin Login", False)
        If (glob_ProgramSettings.AdminPassword.Trim <> "") Then
            ' Locks before the prompt, so every failure path, including cancel, a blank entry or a
            ' decrypt error, ends with features locked.
            glob_AdminFeaturesLocked = True
            AdminLoginToolStripMenuItem.Visible = True


            Dim tmpResult As DialogResult = DialogResult.None
            Dim tmpPWTry As String = ""
            ' The password text is read after ShowDialog returns and before the dialog is
            ' disposed, because the text box is gone after disposal.
            Using dia As New diaMsgBox("To access admin features, enter Admin Password in the box below", "Admin LogIn", True, True, True, True, False, , diaMsgBox.FontSize.Font_16)
                tmpResult = dia.ShowDialog(Me)
                tmpPWTry = dia.txtPassword.Text
                dia.Close()
                dia.Dispose()
            End Using

            ' Both Yes and OK count as confirmation, because the dialog's button layout decides
            ' which one it returns.
            If (tmpResult = Windows.Forms.DialogResult.Yes Or tmpResult = Windows.Forms.DialogResult.OK) Then
                If (tmpPWTry.Trim <> "") Then
                    'Decrypt Stored Pw and compare with entered
                    Dim enc As New clsEncrypt("launchpad")
                    Dim bHadError As Boolean = False
                    Dim sDecryptStoredpw As String = ""

                    Try
                        ' Any exception while decrypting, for example stored text that is not
                        ' valid cipher text, sets bHadError and keeps the features locked.
                        sDecryptStoredpw = enc.DecryptData(glob_ProgramSettings.AdminPassword)
                    Catch ex As Exception
                        bHadError = True
                    End Try

                    If (bHadError = False) Then
                        ' The non-empty check means a stored value that decrypts to an empty
                        ' string can never unlock, even against an empty entry.
                        If (sDecryptStoredpw <> "" AndAlso sDecryptStoredpw = tmpPWTry) Then
                            glob_AdminFeaturesLocked = False
                        Else
                            'let admin features remain locked.
                        End If
                    Else
                        'let admin features remain locked
                    End If
                End If
            End If

            Dim sMsg As String = ""

            If (glob_AdminFeaturesLocked = True) Then
                sMsg = "Admin LogIn Failed"
            Else
                sMsg = "Admin LogIn Success!"
            End If

            Using dia As New diaMsgBox(sMsg, "Login", True, False, False, True, False, , diaMsgBox.FontSize.Font_16)
                dia.ShowDialog(Me)
                dia.Close()
                dia.Dispose()
            End Using

            ' Only the failed case disables these four menu items; success leaves them in whatever
            ' state they already had.
            If (glob_AdminFeaturesLocked = True) Then
                SettingsToolStripMenuItem.Enabled = False
                NewButtonPageToolStripMenuItem.Enabled = False
                SaveButtonsToolStripMenuItem.Enabled = False
                SaveButtonPageAsToolStripMenuItem.Enabled = False
            End If

        End If 'Admin Enabled and Passwword depended

    End Sub
#End Region

    'References the 3D Display Layout Container.
    Private Function ReadLayoutToLayoutContainer(Optional ByVal FilePath As String = "") As Boolean
        ' With no argument the default layout file under MediaDir is used, so MediaDir must end
        ' with a path separator.
        If (FilePath = "") Then FilePath = MediaDir & "DisplayLayouts\" & "3DLayout.dlt"

        If Not glob_FileExists(FilePath) Then
            LOG.AddMSG("File path: " & FilePath & " Could not be found.", False)
            Return False
        Else
            ' Deserializes into the shared field tmpLOCntnr, which INIT_OpenVideoInputDevices
            ' reads later, so the file must load here before cameras are opened.
            If Not DeSerializeXmlData(FilePath, tmpLOCntnr) Then
                LOG.AddMSG("glob_Load3DLayout->Deserialize failed", True)
                Return False
            End If

            ' Deserialization can report success and still leave the container Nothing, so that
            ' case is checked on its own and also returns False.
            If tmpLOCntnr Is Nothing Then
                LOG.AddMSG("glob_Load3DLayout->Deserialize failed", True)
                Return False
            Else
                LOG.AddMSG("glob_Load3DLayout->DeSerialization Worked", False)

                If tmpLOCntnr.Layouts IsNot Nothing AndAlso tmpLOCntnr.Layouts.Length > 0 Then

                    Dim iLayout As Integer = 0
                    ' Renames old output names to the current ones, matching case-insensitively;
                    ' for example "sdi a" becomes "SDI 3" and "DVI" becomes "GFX", and any other
                    ' value is left as it is.
                    For iLayout = 0 To tmpLOCntnr.Layouts.Length - 1
                        '-----------------------------------BLEND OUT ISSUE FIX
                        If (tmpLOCntnr.Layouts(iLayout).RenderToOutput.ToUpper = "SDI1") Then
                            tmpLOCntnr.Layouts(iLayout).RenderToOutput = "SDI 1"
                        ElseIf (tmpLOCntnr.Layouts(iLayout).RenderToOutput.ToUpper = "SDI2") Then
                            tmpLOCntnr.Layouts(iLayout).RenderToOutput = "SDI 2"
                        ElseIf (tmpLOCntnr.Layouts(iLayout).RenderToOutput.ToUpper = "SDI A") Then
                            tmpLOCntnr.Layouts(iLayout).RenderToOutput = "SDI 3"
                        ElseIf (tmpLOCntnr.Layouts(iLayout).RenderToOutput.ToUpper = "SDI B") Then
                            tmpLOCntnr.Layouts(iLayout).RenderToOutput = "SDI 1"
                        ElseIf (tmpLOCntnr.Layouts(iLayout).RenderToOutput.ToUpper = "DVI") Then
                            tmpLOCntnr.Layouts(iLayout).RenderToOutput = "GFX"
                        End If
                        ' Deinterlacing is cleared on every loaded layout whatever its output
                        ' name.
                        tmpLOCntnr.Layouts(iLayout).bDeInterlaceLive = False
                    Next
                End If

                Return True
            End If
        End If
    End Function

#Region "Open Cameras"

    'Looks at what is set in 3DDispLayout (Live Mode On/off) and then Opens or Closes the live Layers.
    Public Function INIT_OpenVideoInputDevices() As Boolean
        ' Walks the loaded layouts in order and uses each position as the sign index for mvp and
        ' for ucPlayCntrl. For each layout with live mode on, it sets the resize option,
        ' transition and easing for the live layer, opens the first input device and reports the
        ' result to that sign's play control. It returns False only when settings, device names or
        ' layouts are missing; device open failures are logged and shown on the play control but
        ' still end in True.
        LOG.AddMSG("OpenVideoInputDevices", False)

        ' An empty device list or layout array returns False before any play control is touched.
        If glob_OutputSettings Is Nothing OrElse
            glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing OrElse
            glob_OutputSettings.lstAvailableInputDeviceNames.Count <= 0 OrElse
            tmpLOCntnr Is Nothing OrElse
            tmpLOCntnr.Layouts Is Nothing OrElse
            tmpLOCntnr.Layouts.Length <= 0 Then

            Return False
        End If

        Dim tmp3DDisLayout As New cls3DDisplayLayout
        Dim Index As Short = 0

        For Each tmp3DDisLayout In tmpLOCntnr.Layouts
            LOG.AddMSG(" Process Layout[" & Index.ToString & "]", False)
            ' Layouts past _MaxAllowedSignIndex are skipped because there is no play control or
            ' sign for them.
            If (Index > _MaxAllowedSignIndex) Then Continue For
            If (tmp3DDisLayout Is Nothing) Then Continue For

            ' The live description is cleared before the checks below, so a layout that ends up
            ' with no camera shows no stale device name.
            ucPlayCntrl(Index).SetLiveDesc("", False)
            LOG.AddMSG("  Layout[" & Index.ToString & "].bShowLive = " & tmp3DDisLayout.bShowLive.ToString, False)

            If tmp3DDisLayout.bShowLive Then

                ' A camera is opened only when a capture card is installed and at least one device
                ' is in in-line mode; otherwise the layout is marked camera off.
                If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then

                    ' Keeping the aspect ratio (last argument 1) uses zoom-and-crop unless the
                    ' layout asks for the live image to be stretched.
                    If Not tmp3DDisLayout.bStretchLive Then
                        LOG.AddMSG("  Layout[" & Index.ToString & "] Setting NextClip Resize Method to _ZoomAndCrop", False)
                        Dim bos As Boolean = False
                        '(ByVal sign As Short, ByVal layerId As Short, ByVal resizeMode As Short, ByVal keepAspectRatio As Short) As Boolean
                        bos = mvp.setClipResizeOption(Index, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)
                        LOG.AddMSG("    Layout[" & Index.ToString & "] setClipResizeOption Returned " & bos.ToString, False)
                        '(ByVal sign As Short, ByVal layerId As Short, ByVal name As String, ByVal durationMs As Double) As Boolean
                        bos = mvp.setNextClipTransition(Index, _3DLayers.LIVE, "Crossfade", 1.0)
                        LOG.AddMSG("    Layout[" & Index.ToString & "] setNextClipTransition Returned " & bos.ToString, False)
                        '(ByVal sign As Short, ByVal layerId As Short, ByVal transitionEasingCurve As String, ByVal easingShape As Double, ByVal inflectionPoint As Double, ByVal steepness As Double)
                        bos = mvp.setNextClipEasingCurve(Index, _3DLayers.LIVE, "InCubic", 0.0, 0.0, 0.0)
                        LOG.AddMSG("    Layout[" & Index.ToString & "] setNextClipEasingCurve Returned " & bos.ToString, False)
                    Else
                        LOG.AddMSG("  Layout[" & Index.ToString & "] Setting NextClip Resize Method to _Stretch", False)
                        Dim bos As Boolean = False
                        bos = mvp.setClipResizeOption(Index, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)
                        LOG.AddMSG("    Layout[" & Index.ToString & "] setClipResizeOption Returned " & bos.ToString, False)
                        bos = mvp.setNextClipTransition(Index, _3DLayers.LIVE, "Crossfade", 1.0)
                        LOG.AddMSG("    Layout[" & Index.ToString & "] setNextClipTransition Returned " & bos.ToString, False)
                        bos = mvp.setNextClipEasingCurve(Index, _3DLayers.LIVE, "InCubic", 0.0, 0.0, 0.0)
                        LOG.AddMSG("    Layout[" & Index.ToString & "] setNextClipEasingCurve Returned " & bos.ToString, False)
                    End If

                    LOG.AddMSG(" Layout[" & Index.ToString & "] Open Cameras", False)

                    ' These deinterlace and mode values are passed unchanged to openVideoDevice2
                    ' for every output type.
                    Dim bDeInterlace As Boolean = True 'True for ALL MODES LIVE OR GFX or NDI
                    Dim iMode As Short = 6

                    Dim tmpSdiOpenResult As Boolean
                    ' SDI layouts and GFX or NDI layouts take the same open call; the two branches
                    ' differ only in their log text.
                    If tmp3DDisLayout.RenderToOutput.Trim.ToLower.Contains("sdi") Then
                        LOG.AddMSG(" Layout[" & Index.ToString & "] is SDI", False)
                        If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                            ' Every layout opens the first available input device name, not one
                            ' chosen per layout.
                            If glob_OutputSettings.lstAvailableInputDeviceNames(0) <> "" Then
                                LOG.AddMSG(" Layout[" & Index.ToString & "] Layer[" & _3DLayers.LIVE.ToString & "] mvp.openVideoDevice2() Using " & glob_OutputSettings.lstAvailableInputDeviceNames(0) & " Deinterlace " & bDeInterlace.ToString & " Mode " & iMode.ToString, False)
                                tmpSdiOpenResult = mvp.openVideoDevice2(Index, _3DLayers.LIVE, glob_OutputSettings.lstAvailableInputDeviceNames(0), bDeInterlace, iMode, 0)
                                LOG.AddMSG("   Layout[" & Index.ToString & "] mvp.openVideoDevice2[] RETURNED " & tmpSdiOpenResult.ToString, False)
                            Else
                                LOG.AddMSG(" Layout[" & Index.ToString & "] SDI.SDI_Input1_DeviceName is NULL Camera WILL NOT be opened", False)
                            End If
                        Else
                            LOG.AddMSG(" Layout[" & Index.ToString & "] SDI Mode is NOT in-line. Camera WILL NOT be opened", False)
                        End If
                    Else
                        LOG.AddMSG(" Layout[" & Index.ToString & "] is GFX or NDI", False)
                        If glob_OutputSettings.IsCardInstalled And glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
                            If (glob_OutputSettings.lstAvailableInputDeviceNames(0) <> "") Then
                                LOG.AddMSG(" Layout[" & Index.ToString & "] Layer[" & _3DLayers.LIVE.ToString & "] mvp.openVideoDevice2() Using " & glob_OutputSettings.lstAvailableInputDeviceNames(0) & " Deinterlace " & bDeInterlace.ToString & " Mode " & iMode.ToString, False)
                                tmpSdiOpenResult = mvp.openVideoDevice2(Index, _3DLayers.LIVE, glob_OutputSettings.lstAvailableInputDeviceNames(0), bDeInterlace, iMode, 0)
                                LOG.AddMSG("   Layout[" & Index.ToString & "] mvp.openVideoDevice2[] RETURNED " & tmpSdiOpenResult.ToString, False)
                            Else
                                LOG.AddMSG(" Layout[" & Index.ToString & "] SDI.SDI_Input1_DeviceName is NULL Camera WILL NOT be opened", False)
                            End If
                        Else
                            LOG.AddMSG(" Layout[" & Index.ToString & "] SDI Mode is NOT in-line. Camera WILL NOT be opened (GFX and NDI)", False)
                        End If
                    End If

                    ' Half a second is allowed to pass after the open call before the resize,
                    ' transition and easing settings are set again for the live layer.
                    System.Threading.Thread.Sleep(500)

                    If tmp3DDisLayout.bStretchLive = False Then
                        LOG.AddMSG("[INFO] Setting NextClip Resize method for Sign " & Index.ToString & ", Layer 0 'LiveVideo'  to _ZoomAndCrop", False)
                        mvp.setClipResizeOption(Index, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)
                        mvp.setNextClipTransition(Index, _3DLayers.LIVE, "Crossfade", 1.0)
                        mvp.setNextClipEasingCurve(Index, _3DLayers.LIVE, "InCubic", 0.0, 0.0, 0.0)
                    Else
                        LOG.AddMSG("[INFO] Setting Next Clip Resize method for Sign " & Index.ToString & ", Layer 1 'LiveVideo' to _Stretch", False)
                        mvp.setClipResizeOption(Index, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)
                        mvp.setNextClipTransition(Index, _3DLayers.LIVE, "Crossfade", 1.0)
                        mvp.setNextClipEasingCurve(Index, _3DLayers.LIVE, "InCubic", 0.0, 0.0, 0.0)
                    End If

                    LOG.AddMSG("   ucPlayCntrl[" & Index.ToString & "].SetLiveDesc [" & glob_OutputSettings.lstAvailableInputDeviceNames(0).ToString & "] CameraOn [" & tmpSdiOpenResult.ToString & "]", False)
                    ' The play control gets the device name together with whether the open call
                    ' returned True, and the flag is then reset so the next layout cannot inherit
                    ' it.
                    ucPlayCntrl(Index).SetLiveDesc(glob_OutputSettings.lstAvailableInputDeviceNames(0), tmpSdiOpenResult)
                    tmpSdiOpenResult = False
                Else
                    LOG.AddMSG("  Layout[" & Index.ToString & "] Capture Card NOT Installed. SetLiveDesc=NULL CameraOff by Default", False)
                    ucPlayCntrl(Index).SetLiveDesc("", False)
                End If
            Else
                LOG.AddMSG("  Layout[" & Index.ToString & "].SetLiveDesc = NULL. CameraOff by Default", False)
                ucPlayCntrl(Index).SetLiveDesc("", False)
            End If

            ' Index counts up only for layouts that reach the end of the loop body.
            Index = CShort(Index + 1)
        Next 'tmpLOCntnr.Layouts

        Return True

    End Function

#End Region

#Region "License Check"
    ''' <summary>
    ''' Returns True only when LicenseCheck passes and the license file in local app data exists and
    ''' is not blank. After that, the file contents decide between a permanent license and the EULA
    ''' flow.
    ''' </summary>
    Private Function LicenseEULACheck() As Boolean
        'Check License
        Dim bMissing As Boolean = False

        ' A failed license check shows the error dialog and returns False. If the form is already
        ' disposed, it returns False without showing the dialog.
        If LicenseCheck(bMissing) = False Then
            If (Me Is Nothing Or Me.IsDisposed) Then
                Return False
            Else
                Dim sMsg As String = "Software license file is INVALID." & vbNewLine &
            "Please contact ObraVia at " & vbNewLine &
            "www.obravia.example or " & vbNewLine & " 1-555-555-0100"
                Dim sTitle As String = "License Error"

                Using dia As New diaMsgBox(sMsg, sTitle, True, True, False, True, False, , diaMsgBox.FontSize.Font_16)
                    dia.ShowDialog(Me)
                    dia.Dispose()
                    sMsg = Nothing
                    sTitle = Nothing
                End Using
            End If

            Return False
        End If

        ' The license marker file is looked up under the user's local application data folder, and
        ' a missing file fails the check.
        Dim sPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) &
            "\ObraVia\Launchpad\lpcfg32.dll"

        If glob_FileExists(sPath) = False Then
            Return False
        End If

        'Check EULA License File
        Dim tmp As String = String.Empty
        Try
            tmp = File.ReadAllText(sPath)
        Catch ex As Exception
            tmp = String.Empty
        End Try

        ' A file that cannot be read is treated as blank and fails the check.
        If (tmp.Trim <> "") Then
            tmp = tmp.Trim

            ' Text that contains "/", "\" or "-" counts as a permanent license and skips the EULA.
            ' For example, text such as "abc" contains none of these and falls through to the EULA
            ' check.
            If tmp.Contains("/") Or tmp.Contains("\") Or tmp.Trim.Contains("-") Then
                'Perm License 
                Return True
            Else
                ' The EULA dialog appears only until it has been accepted once.
                If (glob_ProgramSettings.EULA_Agreed = False) Then
                    'Show EULA

                    Dim tmpDia As New diaEULA
                    Dim tmpResult As DialogResult = tmpDia.ShowDialog(Me)

                    If (tmpResult = Windows.Forms.DialogResult.OK Or tmpResult = Windows.Forms.DialogResult.Yes) Then
                        'save global program settings for further checks.
                        glob_ProgramSettings.EULA_Agreed = True
                        ' Acceptance is saved at once, so later starts do not show the EULA again.
                        SaveGlobProgramSettings()
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            End If
        Else
            Return False
        End If
    End Function
#End Region


    ''' <summary>
    ''' Reports through ByRef flags whether the root sys file in the clip directory has a backup
    ''' marker and whether its last write time is more than two days old. bDoesBackupExist is only
    ''' ever set to True and sSincelastBackup is only set when a warning is raised, so the caller
    ''' must set their starting values.
    ''' </summary>
    Private Sub BackupServer_CheckLastBackup(ByRef bDoesBackupExist As Boolean, ByRef bShowWarning As Boolean, ByRef sSincelastBackup As String)
        Dim bError As Boolean = False
        Dim LRPath As String = glob_ProgramSettings.ClipDirectory
        ' Adds the trailing backslash only when it is missing, so the file name is never joined
        ' without a separator.
        If (LRPath.EndsWith("\") = False) Then LRPath = LRPath & "\"
        LRPath = LRPath & "_LaunchpadRoot.sys"

        If (glob_FileExists(LRPath)) Then
            ' Without a backup marker line, no warning is shown and bDoesBackupExist keeps the
            ' caller's value.
            If SysFileHasBeenBackedUp(LRPath) = True Then
                bDoesBackupExist = True
                Dim LastModDate As DateTime = DateTime.MinValue
                Try
                    LastModDate = File.GetLastWriteTime(LRPath)
                Catch ex As Exception
                    bError = True
                End Try

                If (bError = False) Then

                    ' A write time with an implausibly early year, such as DateTime.MinValue,
                    ' suppresses the warning instead of reporting a huge day count.
                    If (LastModDate.Year < 2000) Then
                        bShowWarning = False
                        Exit Sub
                    End If

                    Dim tmpDate As DateTime = Now

                    Dim DaysDiff As Long = 0

                    Try
                        ' Counts whole days from the last write to now; a file written 5 days ago
                        ' gives 5.
                        DaysDiff = DateDiff(DateInterval.Day, LastModDate, Now)
                    Catch ex As Exception
                        bError = True
                    End Try

                    If (bError = False) Then
                        ' The warning starts at 3 days. For example, a day count of 5 sets
                        ' bShowWarning and sSincelastBackup to "5", while a count of 2 clears the
                        ' warning.
                        If (DaysDiff > 2) Then
                            bShowWarning = True
                            sSincelastBackup = DaysDiff.ToString
                        Else
                            bShowWarning = False
                        End If 'daysdiff
                    End If

                End If 'bError
            Else
                bShowWarning = False
            End If
        Else
            bShowWarning = False
        End If 'file exists
    End Sub

    ''' <summary>
    ''' Returns True when any line of the file contains "backup" in any letter case, and False when
    ''' the file is missing or cannot be opened.
    ''' </summary>
    Private Function SysFileHasBeenBackedUp(ByVal sPath As String) As Boolean
        If (glob_FileExists(sPath) = False) Then
            Return False
        Else
            Dim r As StreamReader = Nothing
            Try
                r = My.Computer.FileSystem.OpenTextFileReader(sPath)
            Catch ex As Exception
                r = Nothing
            End Try

            If (r Is Nothing) Then
                Return False
            Else
                Dim tmprw As String = String.Empty
                Dim bFound As Boolean = False

                ' Reads line by line and stops at the first matching line or at end of file, where
                ' ReadLine returns Nothing.
                Do
                    tmprw = r.ReadLine

                    If (tmprw IsNot Nothing) Then
                        If (tmprw.Trim.ToLower.Contains("backup") = True) Then
                            bFound = True
                            Exit Do
                        End If
                    Else
                        bFound = False
                    End If

                Loop Until (tmprw Is Nothing Or bFound = True)

                ' The reader is closed on both the found and the not-found path before the result
                ' is returned.
                r.Close()

                Return bFound
            End If
        End If
    End Function

#Region "Check Registry, System Files, Windows Hacks"
    'Checks that the systems have their audio files and video files setup correctly
    Private Sub VerifyWindowsHacks(ByRef bWarnUser As Boolean)
        '--------------------------------------------
        'CHECK {e06d8026-db46-11cf-b4d1-00805f6cbbea}
        '--------------------------------------------
        Dim s As String = ""
        ' Sets bWarnUser by reading DirectShow preferred-filter values one after another and
        ' comparing each with an expected value. A read error or an empty value clears the warning
        ' and stops. A value that differs sets the warning and skips the checks after it. For
        ' example, if the first value matches and the second differs, the result is True and the
        ' third value is never read.
        Dim bHadError As Boolean = False

        Try
            s = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{e06d8026-db46-11cf-b4d1-00805f6cbbea}", "")
        Catch ex As Exception

            If (Not ex.Message Is Nothing) Then
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred (e06d8026-db46-11cf-b4d1-00805f6cbbea)]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred (e06d8026-db46-11cf-b4d1-00805f6cbbea)]", True)
            End If

            bHadError = True
        End Try

        ' A failed registry read never warns the user; it is only logged.
        If (bHadError = True) Then
            bWarnUser = False
            Exit Sub
        End If

        ' GetValue returns the "" default when the value name is absent, and VB compares Nothing
        ' equal to "", so a missing key also takes the no-warning exit.
        If (s <> "") Then
            If (s.Trim.ToUpper = "{EE30215D-164F-4A92-A4EB-9D4C13390F9F}") Then
                bWarnUser = False
            Else
                LOG.AddMSG("Verify Registry Settings->{e06d8026-db46-11cf-b4d1-00805f6cbbea}", True)
                bWarnUser = True
            End If
        Else
            bWarnUser = False
            Exit Sub
        End If

        ' The second value is checked only when the first one matched.
        If (bWarnUser = False) Then
            '--------------------------------------------
            'CHECK {31435641-0000-0010-8000-00AA00389B71}
            '--------------------------------------------
            s = ""
            Try
                s = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{31435641-0000-0010-8000-00AA00389B71}", "")
            Catch ex As Exception
                If (Not ex.Message Is Nothing) Then
                    LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({31435641-0000-0010-8000-00AA00389B71})]" & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({31435641-0000-0010-8000-00AA00389B71})]", True)
                End If

                bHadError = True
            End Try

            If (bHadError = True) Then
                bWarnUser = False
                Exit Sub
            End If

            If (s <> "") Then
                If (s.Trim.ToUpper = "{EE30215D-164F-4A92-A4EB-9D4C13390F9F}") Then
                    bWarnUser = False
                Else
                    LOG.AddMSG("Verify Registry Settings->{31435641-0000-0010-8000-00AA00389B71}", True)
                    bWarnUser = True
                End If
            Else
                bWarnUser = False
                Exit Sub
            End If

        End If


        '--------------------------------------------
        'CHECK {000000FF-0000-0010-8000-00aa00389b71}
        '--------------------------------------------
        If (bWarnUser = False) Then
            ' The third value is checked only when no earlier check raised the warning, and it is
            ' compared with a different expected value from the first two.
            s = ""
            Try
                s = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{000000FF-0000-0010-8000-00aa00389b71}", "")
            Catch ex As Exception
                If (Not ex.Message Is Nothing) Then
                    LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({000000FF-0000-0010-8000-00aa00389b71})]" & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({000000FF-0000-0010-8000-00aa00389b71})]", True)
                End If

                bHadError = True
            End Try

            If (bHadError = True) Then
                bWarnUser = False
                Exit Sub
            End If

            ' Every outcome of this last check exits, so this comparison alone decides the final
            ' result.
            If (s <> "") Then
                If (s.Trim.ToUpper = "{E8E73B6B-4CB3-44A4-BE99-4F7BCB96E491}") Then
                    bWarnUser = False
                    Exit Sub
                Else
                    LOG.AddMSG("Verify Registry Settings->{000000FF-0000-0010-8000-00aa00389b71}", True)
                    bWarnUser = True
                    Exit Sub
                End If
            Else
                bWarnUser = False
                Exit Sub
            End If
        End If


        'Mpeg Video Decoder=e06d8026-db46-11cf-b4d1-00805f6cbbea=First
        'Microsoft MPEG-2 Video Decoder=31435641-0000-0010-8000-00aa00389b71=Second
        'Mpeg Audio Decoder=000000FF-0000-0010-8000-00aa00389b71=First
    End Sub

    'Checks that the Windows Update Service is running, it might be one of the culprits for Mpeg errors
    Private Function IsWindowsUpdateRunning() As Boolean
        ' Looks through all installed services for the one named "wuauserv" and returns True only
        ' if it is currently running; if no such service exists, the result is False.
        Dim bRunning As Boolean = False
        Dim controllers() As System.ServiceProcess.ServiceController
        controllers = System.ServiceProcess.ServiceController.GetServices()
        Dim controller As System.ServiceProcess.ServiceController
        For Each controller In controllers
            If controller.ServiceName = "wuauserv" Then
                If controller.Status = ServiceProcess.ServiceControllerStatus.Running Then bRunning = True
            End If
        Next
        Return bRunning
    End Function

    'Stops the Windows Update Service, it might be one of the culprits for Mpeg errors 
    Private Function StopUpdateService() As Boolean
        Try
            ' If the service is not running, Stop throws, and the Catch below logs the error and
            ' returns False.
            Dim sc As New System.ServiceProcess.ServiceController("wuauserv")
            sc.Stop()
            ' Waits up to five seconds for the stopped state; if it is not reached in time,
            ' WaitForStatus throws and the function returns False.
            Dim timeSpan As New System.TimeSpan(0, 0, 5)
            sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, timeSpan)
            Return True
        Catch ex As Exception
            If (Not ex.Message Is Nothing) Then
                LOG.AddMSG(ex.Message, True)
            End If
            Return False
        End Try
    End Function

    '----------------------------------------------------

    'Disables the Windows Update Service, it might be one of the culprits for Mpeg errors
    Private Function DisableUpdateService() As Boolean
        '"HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\services\wuauserv"
        '"Start"
        '    0x00000004 (4)

        Try
            ' A Start value of 4 sets the service start type to disabled; writing under
            ' HKEY_LOCAL_MACHINE needs administrator rights, and a refused write is logged and
            ' returns False.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\services\wuauserv", "Start", 4)
            Return True
        Catch ex As Exception
            If Not (ex.Message Is Nothing) Then
                LOG.AddMSG(ex.Message, True)
            End If
            Return False
        End Try
    End Function

#End Region

#Region "frmUI"

    ''' <summary>
    ''' Shows the external-data, stat-crew and audio controls, and chooses which switcher panels are
    ''' visible from the in-line device mode.
    ''' </summary>
    Private Sub ShowUIelements_ProMode()
        UcExternalData1.Visible = True
        UcExternalData2.Visible = True
        UcExternalData3.Visible = True
        UcExternalData4.Visible = True

        UcStatCrew1.Visible = True
        UcStatCrew2.Visible = True

        ' With devices in in-line mode the preview and swap panels are shown; otherwise only the
        ' logo background is shown. The transitions panel is hidden in both cases.
        If glob_OutputSettings.AreAnyDevicesIn_InLineMode Then
            pnlSwitcher_LogoBackground.Visible = False
            pnlSwitcher_PreviewWindows.Visible = True
            pnlSwitcher_Trans_Swap.Visible = True
            pnlSwitcher_Transitions.Visible = False
        Else
            pnlSwitcher_LogoBackground.Visible = True
            pnlSwitcher_PreviewWindows.Visible = False
            pnlSwitcher_Trans_Swap.Visible = False
            pnlSwitcher_Transitions.Visible = False
        End If

        refreshMe()
        Uc_Audio1.Visible = True
    End Sub

    'A function to free all Ram used by the Page then, disposed them when UI closes
    Private Sub frmUI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' A missing event argument or CloseReason.None leaves the mode text empty, which later
        ' counts as a manual close.
        Dim sClosingMode As String = ""

        If (e IsNot Nothing) Then
            If (e.CloseReason = CloseReason.None) Then
                sClosingMode = ""
            Else
                sClosingMode = e.CloseReason.ToString.ToLower
            End If
        End If

        'True = Manual Close, False = Closed by other means
        Dim bX As Boolean = False
        ' Only reasons whose names contain "windows", such as WindowsShutDown, skip the
        ' confirmation; every other reason asks the user first.
        If (sClosingMode.ToLower.Contains("windows")) Then

            bX = False
        Else
            bX = True
        End If

        If Not (LOG Is Nothing) Then
            LOG.AddMSG("FormClosing [" & sClosingMode & "]", False)
        End If


        If (bX = True) Then
            'closing by Stop, or by clicking the X button. Not explicity closing
            Using dia As New diaMsgBox("Are you sure you would like to CLOSE LaunchPad?", "Confirm Program Close", True, True, False, True, False, , diaMsgBox.FontSize.Font_16)
                ' The splash form is hidden first so it cannot cover the confirmation dialog.
                If Not fsplash Is Nothing Then fsplash.Hide()

                Dim tmpResult As DialogResult = dia.ShowDialog(Me)

                If (tmpResult = Windows.Forms.DialogResult.Cancel Or
                    tmpResult = Windows.Forms.DialogResult.No) Then

                    ' Cancelling here leaves the form open, and none of the shutdown steps below
                    ' have run yet.
                    e.Cancel = True
                    Exit Sub
                Else
                    dia.lblMsg.Text = "Please Wait.."
                    dia.Close()
                    dia.Dispose()
                End If

            End Using
        End If

        ' The shutdown flag is set before anything is closed, so other code that checks it sees
        ' the form as shutting down during the steps below. The TCP server, play controls and TCP
        ' clients are stopped first, then timers, stats, RTD, audio and scripts.
        _uiShuttingDown = True
        frmUI_Close_TCPServer()

        frmUI_Stop_PlayControls()
        TCPClientList_Disconnect()

        'Close Timers
        frmUI_Close_Timers()

        'Close Stats
        frmUI_Close_Stats()

        'Close RTD
        frmUI_Close_RTD()

        'Close Audio Control
        frmUI_Close_AudioControls()

        'Close Scripts
        frmUI_Close_Scripts()

        ' In shell replacement mode the user chooses between shutting down the computer and
        ' starting Explorer, since there is no other shell to return to.
        If (glob_ProgramSettings.ShellReplacementMode = True) Then

            If (Me Is Nothing Or Me.IsDisposed) Then
                Exit Sub
            Else
                Dim tmpDlgResult As DialogResult = DialogResult.None
                Using dia As New diaMsgBox("Would you like to shutdown the server??" & vbNewLine & "Click NO to Exit to Windows.", "Shutdown or Exit to Windows", True, True, False, True, False, , diaMsgBox.FontSize.Font_16)
                    tmpDlgResult = dia.ShowDialog(Me)
                    dia.Close()
                    dia.Dispose()
                End Using

                ' Yes or OK runs Shutdown.exe with a five-second delay; any other answer starts
                ' Explorer.
                If (tmpDlgResult = Windows.Forms.DialogResult.Yes Or tmpDlgResult = Windows.Forms.DialogResult.OK) Then
                    'Shutdown Computer
                    System.Diagnostics.Process.Start("Shutdown.exe", "-s -t 5")
                Else
                    'Show windows
                    System.Diagnostics.Process.Start("Explorer.exe")
                End If
            End If

        End If 'shell replace mode

        ' LOG is disposed and set to Nothing last, so code that runs after this point must check
        ' LOG for Nothing before writing to it.
        LOG.Dispose()
        LOG = Nothing

    End Sub

    Private Sub frmUI_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The global LiveUI is cleared only if it still points to this instance, so a newer form
        ' that has replaced it is not cleared.
        If (LiveUI Is Me) Then
            LiveUI = Nothing
        End If
    End Sub

#End Region

End Class
