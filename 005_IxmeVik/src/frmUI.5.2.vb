' Loads the display-layout file into tmpLOCntnr, then uses that container to open one live capture
' device per sign through the mvp player and report the result to each ucPlayCntrl. So the layout
' must be read before INIT_OpenVideoInputDevices runs. The rest of the partial form handles
' startup and shutdown: a license and EULA gate, a warning about a stale system-file backup,
' DirectShow registry checks, Windows Update service control, pro-mode panel visibility, and the
' FormClosing teardown. FormClosing asks for confirmation, stops timers, servers, playlists, audio
' and scripts in a fixed order, and may then shut the machine down or start Explorer.
Imports System.IO
Imports System.Threading
Imports <xmlns:ns="PlaylistV34.xsd">
Imports Axmvplay25Lib
Imports Newtonsoft

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deserializes a layout file into the shared tmpLOCntnr and normalizes each layout's output
    ''' name. It returns False if the file is missing, deserialization fails, or the container is
    ''' Nothing; otherwise it returns True, even when there are no layouts. An empty FilePath
    ''' selects the default 3DLayout.dlt under MediaDir.
    ''' </summary>
    Private Function ReadLayoutToLayoutContainer(Optional FilePath As String = "") As Boolean
        Dim sPath As String
        If FilePath = "" Then
            sPath = MediaDir & "DisplayLayouts\3DLayout.dlt"
        Else
            sPath = FilePath
        End If

        If System.IO.File.Exists(sPath) = False Then
            LOG.AddMSG("File path: " & sPath & " Could not be found.", False)
            Return False
        End If

        ' DeSerializeXmlData fills tmpLOCntnr. Checking its Boolean result and then checking for
        ' Nothing gives both failure modes the same log text and the same False result.
        If DeSerializeXmlData(sPath, tmpLOCntnr) = False Then
            LOG.AddMSG("glob_Load3DLayout->Deserialize failed", True)
            Return False
        End If
        If tmpLOCntnr Is Nothing Then
            LOG.AddMSG("glob_Load3DLayout->Deserialize failed", True)
            Return False
        End If
        LOG.AddMSG("glob_Load3DLayout->DeSerialization Worked", False)
        If tmpLOCntnr.Layouts IsNot Nothing Then
            If tmpLOCntnr.Layouts.Length > 0 Then
                Dim k As Integer = 0
                ' The output name is compared in upper case and rewritten to the spaced form. For
                ' example, "sdi a" becomes "SDI 3", "SDI B" becomes "SDI 1", and "DVI" becomes
                ' "GFX". Values such as "SDI 1" or "NDI" match no branch and are left unchanged.
                For k = 0 To tmpLOCntnr.Layouts.Length - 1
                    If tmpLOCntnr.Layouts(k).RenderToOutput.ToUpper = "SDI1" Then
                        tmpLOCntnr.Layouts(k).RenderToOutput = "SDI 1"
                    ElseIf tmpLOCntnr.Layouts(k).RenderToOutput.ToUpper = "SDI2" Then
                        tmpLOCntnr.Layouts(k).RenderToOutput = "SDI 2"
                    ElseIf tmpLOCntnr.Layouts(k).RenderToOutput.ToUpper = "SDI A" Then
                        tmpLOCntnr.Layouts(k).RenderToOutput = "SDI 3"
                    ElseIf tmpLOCntnr.Layouts(k).RenderToOutput.ToUpper = "SDI B" Then
                        tmpLOCntnr.Layouts(k).RenderToOutput = "SDI 1"
                    ElseIf tmpLOCntnr.Layouts(k).RenderToOutput.ToUpper = "DVI" Then
                        tmpLOCntnr.Layouts(k).RenderToOutput = "GFX"
                    End If
                    ' Every loaded layout has live de-interlacing turned off, whatever the file
                    ' says.
                    tmpLOCntnr.Layouts(k).bDeInterlaceLive = False
                Next
            End If
        End If
        Return True
    End Function

#Region "Sub_OpenVideoInputDevices"
    ''' <summary>
    ''' Reads the LIVE layer for each LAYOUT
    ''' and opens a video capture device.
    ''' </summary>
    Public Function INIT_OpenVideoInputDevices() As Boolean
        ' Returns False without touching any control when output settings, the input-device name
        ' list, or the layouts are absent or empty. Otherwise it always returns True, even if no
        ' camera opened; per-sign success is reported only through SetLiveDesc.
        LOG.AddMSG("OpenVideoInputDevices", False)
        If glob_OutputSettings Is Nothing Then Return False
        If glob_OutputSettings.lstAvailableInputDeviceNames Is Nothing Then Return False
        If glob_OutputSettings.lstAvailableInputDeviceNames.Count <= 0 Then Return False
        If tmpLOCntnr Is Nothing Then Return False
        If tmpLOCntnr.Layouts Is Nothing Then Return False
        If tmpLOCntnr.Layouts.Length = 0 Then Return False

        ' This instance is replaced by the first element the For Each assigns, so its construction
        ' has no effect on the loop.
        Dim lLayout As New cls3DDisplayLayout
        Dim shSignIndex As Short = 0

        ' shSignIndex is the sign number passed to mvp and the index into ucPlayCntrl. It advances
        ' once per processed layout at the bottom of the loop. Layouts past _MaxAllowedSignIndex
        ' are skipped, but they still advance it.
        For Each lLayout In tmpLOCntnr.Layouts
            LOG.AddMSG(" Process Layout[" & shSignIndex.ToString & "]", False)
            If shSignIndex <= _MaxAllowedSignIndex Then
                ' Continue For jumps past the increment at the bottom of the loop, so a Nothing
                ' entry does not consume a sign index; the next layout reuses the same index.
                If lLayout Is Nothing Then Continue For

                ''-- tell the 'alpha 125' backup pane for playcntrl which layer to flip to           
                ucPlayCntrl(shSignIndex).SetLiveDesc("", False)

                LOG.AddMSG("  Layout[" & shSignIndex.ToString & "].bShowLive = " & lLayout.bShowLive.ToString, False)
                ''-- If bShowLive evals true and cardsettings show capture card is installed and sdi is in inline mode
                ''-- then open SDI capture
                If lLayout.bShowLive = True Then
                    ' A camera is opened only when bShowLive is set, a capture card is installed,
                    ' and at least one device is in in-line mode. In every other case the control
                    ' is cleared with an empty description and camera-off.
                    If glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then

                        ''-- Set Resize Method for NEXT clip
                        If lLayout.bStretchLive = False Then
                            LOG.AddMSG("  Layout[" & shSignIndex.ToString & "] Setting NextClip Resize Method to _ZoomAndCrop", False)
                            Dim b2 As Boolean = False
                            b2 = mvp.setClipResizeOption(shSignIndex, _
                                                         _3DLayers.LIVE, _
                                                         setClipResizeOption_Value._ZoomAndCrop, _
                                                         1)
                            LOG.AddMSG("    Layout[" & shSignIndex.ToString & "] setClipResizeOption Returned " & b2.ToString, False)
                            b2 = mvp.setNextClipTransition(shSignIndex, _
                                                           _3DLayers.LIVE, _
                                                           "Crossfade", _
                                                           1)
                            LOG.AddMSG("    Layout[" & shSignIndex.ToString & "] setNextClipTransition Returned " & b2.ToString, False)
                            b2 = mvp.setNextClipEasingCurve(shSignIndex, _
                                                            _3DLayers.LIVE, _
                                                            "InCubic", _
                                                            0, _
                                                            0, _
                                                            0)
                            LOG.AddMSG("    Layout[" & shSignIndex.ToString & "] setNextClipEasingCurve Returned " & b2.ToString, False)
                        Else
                            LOG.AddMSG("  Layout[" & shSignIndex.ToString & "] Setting NextClip Resize Method to _Stretch", False)
                            Dim b2 As Boolean = False
                            mvp.setClipResizeOption(shSignIndex, _
                                                    _3DLayers.LIVE, _
                                                    setClipResizeOption_Value._Stretch, _
                                                    1)
                            LOG.AddMSG("    Layout[" & shSignIndex.ToString & "] setClipResizeOption Returned " & b2.ToString, False)
                            mvp.setNextClipTransition(shSignIndex, _
                                                      _3DLayers.LIVE, _
                                                      "Crossfade", _
                                                      1)
                            LOG.AddMSG("    Layout[" & shSignIndex.ToString & "] setNextClipTransition Returned " & b2.ToString, False)
                            mvp.setNextClipEasingCurve(shSignIndex, _
                                                       _3DLayers.LIVE, _
                                                       "InCubic", _
                                                       0, _
                                                       0, _
                                                       0)
                            LOG.AddMSG("    Layout[" & shSignIndex.ToString & "] setNextClipEasingCurve Returned " & b2.ToString, False)
                        End If

                        LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] Open Cameras", False)
                        Dim bCamOn As Boolean = False
                        ' The output name is trimmed and compared in lower case, so any name
                        ' containing "sdi" takes this branch; "GFX" and "NDI" take the other. Both
                        ' branches open the first entry in lstAvailableInputDeviceNames on the
                        ' LIVE layer with the same arguments and differ only in their log
                        ' messages.
                        If lLayout.RenderToOutput.Trim.ToLower.Contains("sdi") Then
                            'GFX out layout assigned to SDI1 or SDI2 so open SDI1 or SDI2
                            LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] is SDI", False)
                            If glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
                                ''-- If the first listed Capture card name is something then try to open it.
                                If glob_OutputSettings.lstAvailableInputDeviceNames(0) <> "" Then
                                    ''-- Open Layer 1 with the device name
                                    LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] Layer[" & _3DLayers.LIVE.ToString & "] mvp.openVideoDevice2() Using " & glob_OutputSettings.lstAvailableInputDeviceNames(0), False)
                                    ' bCamOn holds openVideoDevice2's result. That result is later
                                    ' passed to SetLiveDesc so the play control shows whether the
                                    ' camera actually opened.
                                    bCamOn = mvp.openVideoDevice2(shSignIndex, _
                                                                  _3DLayers.LIVE, _
                                                                  glob_OutputSettings.lstAvailableInputDeviceNames(0), _
                                                                  False, _
                                                                  CShort(0), _
                                                                  0)
                                    LOG.AddMSG("   Layout[" & shSignIndex.ToString & "] mvp.openVideoDevice2[] RETURNED " & bCamOn.ToString, False)
                                Else
                                    LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] SDI.SDI_Input1_DeviceName is NULL Camera WILL NOT be opened", False)
                                End If
                            Else
                                LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] SDI Mode is NOT in-line. Camera WILL NOT be opened", False)
                            End If
                        Else
                            'GFX out layout assigned to DVI so open GFX
                            LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] is GFX or NDI", False)
                            If glob_OutputSettings.IsCardInstalled = True And glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
                                ''-- If the first listed Capture card name is something then try to open it.
                                If glob_OutputSettings.lstAvailableInputDeviceNames(0) <> "" Then
                                    ''-- Open Layer 1 with the device name
                                    LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] Layer[" & _3DLayers.LIVE.ToString & "] mvp.openVideoDevice2() Using " & glob_OutputSettings.lstAvailableInputDeviceNames(0), False)
                                    bCamOn = mvp.openVideoDevice2(shSignIndex, _
                                                          _3DLayers.LIVE, _
                                                          glob_OutputSettings.lstAvailableInputDeviceNames(0), _
                                                          False, _
                                                          CShort(0), _
                                                          0)
                                    LOG.AddMSG("   Layout[" & shSignIndex.ToString & "] mvp.openVideoDevice2[] RETURNED " & bCamOn.ToString, False)
                                Else
                                    LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] SDI.SDI_Input1_DeviceName is NULL Camera WILL NOT be opened", False)
                                End If
                            Else
                                LOG.AddMSG(" Layout[" & shSignIndex.ToString & "] SDI Mode is NOT in-line. Camera WILL NOT be opened (GFX and NDI)", False)
                            End If
                        End If

                        ' Blocks the calling thread for 500 ms between the device-open attempt and
                        ' re-applying the next-clip resize, transition and easing settings.
                        System.Threading.Thread.Sleep(500)
                        ''-- Set Resize Method for NEXT clip
                        If lLayout.bStretchLive = False Then
                            LOG.AddMSG("[INFO] Setting NextClip Resize method for Sign " & shSignIndex.ToString & ", Layer 0 'LiveVideo'  to _ZoomAndCrop", False)
                            ' This second pass uses the _ResizeOptions enumeration rather than
                            ' setClipResizeOption_Value, and its return values are not captured or
                            ' logged.
                            mvp.setClipResizeOption(shSignIndex, _
                                                    _3DLayers.LIVE, _
                                                    _ResizeOptions._ZoomAndCrop, _
                                                    1)
                            mvp.setNextClipTransition(shSignIndex, _
                                                      _3DLayers.LIVE, _
                                                      "Crossfade", _
                                                      1)
                            mvp.setNextClipEasingCurve(shSignIndex, _
                                                       _3DLayers.LIVE, _
                                                       "InCubic", _
                                                       0, _
                                                       0, _
                                                       0)
                        Else
                            LOG.AddMSG("[INFO] Setting Next Clip Resize method for Sign " & shSignIndex.ToString & ", Layer 1 'LiveVideo' to _Stretch", False)
                            mvp.setClipResizeOption(shSignIndex, _
                                                    _3DLayers.LIVE, _
                                                    _ResizeOptions._Stretch, _
                                                    1)
                            mvp.setNextClipTransition(shSignIndex, _
                                                      _3DLayers.LIVE, _
                                                      "Crossfade", _
                                                      1)
                            mvp.setNextClipEasingCurve(shSignIndex, _
                                                       _3DLayers.LIVE, _
                                                       "InCubic", _
                                                       0, _
                                                       0, _
                                                       0)
                        End If

                        ' Device name 0 is always the one reported, even when the open was skipped
                        ' because the name was empty. In that case bCamOn is still False.
                        LOG.AddMSG("   ucPlayCntrl[" & shSignIndex.ToString & "].SetLiveDesc [" & glob_OutputSettings.lstAvailableInputDeviceNames(0).ToString & "] CameraOn [" & bCamOn.ToString & "]", False)
                        ucPlayCntrl(shSignIndex).SetLiveDesc(glob_OutputSettings.lstAvailableInputDeviceNames(0), bCamOn)
                        ' bCamOn is reset so the next layout's result starts from False.
                        bCamOn = False
                    Else
                        LOG.AddMSG("  Layout[" & shSignIndex.ToString & "] Capture Card NOT Installed. SetLiveDesc=NULL CameraOff by Default", False)

                        ucPlayCntrl(shSignIndex).SetLiveDesc("", False)
                    End If

                Else
                    LOG.AddMSG("  Layout[" & shSignIndex.ToString & "].SetLiveDesc = NULL. CameraOff by Default", False)

                    ''-- No video capture for this layer.
                    ucPlayCntrl(shSignIndex).SetLiveDesc("", False)
                End If
            End If
            shSignIndex += CShort(1)
        Next
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Returns True only when LicenseCheck succeeds and a non-empty file exists under the local
    ''' application data folder. The file's content then decides whether the EULA must be accepted.
    ''' When LicenseCheck fails, a modal license-error box is shown and False is returned.
    ''' </summary>
    Private Function LicenseEULACheck() As Boolean
        Dim bResult As Boolean = False
        ' LicenseCheck's own return value decides the path here; bResult is filled by reference
        ' but not read afterwards.
        Dim bSuccess As Boolean = LicenseCheck(bResult)
        If bSuccess = False Then
            If Me Is Nothing Or Me.IsDisposed = True Then Return False
            Dim str1 As String = "Software license file is INVALID." & vbCrLf & "Please contact ObraVia at " & vbCrLf & "www.obravia.example or " & vbCrLf & " 1-555-010-0100"
            Dim str2 As String = "License Error"
            Using dia As New diaMsgBox(str1,
                                       str2,
                                       True,
                                       True,
                                       False,
                                       True,
                                       False,
                                       1, diaMsgBox.FontSize.Font_16)
                dia.ShowDialog(Me)
                ' The Using block would dispose the dialog anyway; the explicit Dispose and
                ' Nothing assignments come after ShowDialog has returned.
                dia.Dispose()
                str1 = Nothing
                str2 = Nothing
            End Using
            Return False
        Else
            Dim appDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim licensePath As String = appDataDir & "\ObraVia\Launchpad\lpcfg32.dll"
            ' A missing file, an unreadable file, or content that is blank after trimming all
            ' return False.
            If System.IO.File.Exists(licensePath) Then
                Dim sBuff As String = String.Empty
                Try
                    sBuff = System.IO.File.ReadAllText(licensePath)
                Catch ex As Exception
                    sBuff = String.Empty
                End Try
                If sBuff.Trim <> "" Then
                    sBuff = sBuff.Trim
                    ' Content with no slash, backslash or dash goes through the EULA check.
                    ' Content containing any of those three characters returns True with no EULA
                    ' prompt.
                    If Not sBuff.Contains("/") And Not sBuff.Contains("\") And Not sBuff.Trim.Contains("-") Then
                        ' The EULA dialog appears only until it has been accepted once. OK or Yes
                        ' sets EULA_Agreed and saves the program settings so later starts skip the
                        ' prompt. Any other result returns False.
                        If glob_ProgramSettings.EULA_Agreed = False Then
                            Dim dia As New diaEULA
                            Dim res As DialogResult = dia.ShowDialog(Me)
                            If res = System.Windows.Forms.DialogResult.OK Or res = Windows.Forms.DialogResult.Yes Then
                                glob_ProgramSettings.EULA_Agreed = True
                                SaveGlobProgramSettings()
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Reports through ByRef arguments whether the root system file records a backup and whether
    ''' the user should be warned. bDoesBackupExist is only ever set to True here, so callers must
    ''' initialize it. When a timestamp or date-difference error occurs, bShowWarning and
    ''' sSincelastBackup keep whatever values the caller passed in.
    ''' </summary>
    Private Sub BackupServer_CheckLastBackup(ByRef bDoesBackupExist As Boolean, _
                                             ByRef bShowWarning As Boolean, _
                                             ByRef sSincelastBackup As String)

        Dim bError As Boolean = False

#Region "Read file properties"
        ''=== Get directory of system file
        Dim src As String = glob_ProgramSettings.ClipDirectory
        ' Adds a trailing backslash so the file name joins the directory correctly. For example,
        ' C:\Clips becomes C:\Clips\_LaunchpadRoot.sys.
        If src.EndsWith("\") = False Then src &= "\"
        src &= "_LaunchpadRoot.sys"

        If System.IO.File.Exists(src) = False Then
            bShowWarning = False
            Exit Sub
        Else
            ' The backup age is taken from the system file's own last-write time, once
            ' SysFileHasBeenBackedUp has found a backup line inside it.
            If SysFileHasBeenBackedUp(src) = True Then
                bDoesBackupExist = True
                Dim BackupDate As DateTime = DateTime.MinValue
                Try
                    BackupDate = System.IO.File.GetLastWriteTime(src)
                Catch ex As Exception
                    bError = True
                    Exit Try
                End Try
                If bError = False Then
                    ' Timestamps older than this year cutoff suppress the warning instead of
                    ' producing a huge day count; this includes the DateTime.MinValue default.
                    If BackupDate.Year < 2000 Then
                        bShowWarning = False
                        Exit Sub
                    End If

                    Dim td As System.DateTime = DateAndTime.Now
                    Dim dif As Long = 0
                    Try
                        ' DateDiff by Day counts calendar-day boundaries crossed. A file last
                        ' written three days ago gives dif = 3, which is above 2, so the warning
                        ' is shown with sSincelastBackup = "3". A file from two days ago shows no
                        ' warning.
                        dif = DateDiff(Microsoft.VisualBasic.DateInterval.Day, BackupDate, DateAndTime.Now)
                    Catch ex As Exception
                        bError = True
                        Exit Try
                    End Try
                    If bError = False Then
                        If dif > 2 Then
                            ''--- warn user
                            bShowWarning = True
                            sSincelastBackup = dif.ToString

                            ''-- since variance is greater than my tolerance of two days...
                            Exit Sub
                        Else
                            bShowWarning = False
                            Exit Sub
                        End If
                    End If
                End If
            Else
                ''-- The file exists but does not show backup in it.
                bShowWarning = False
                Exit Sub
            End If
        End If

#End Region

    End Sub
    ''' <summary>
    ''' Scans the file line by line and returns True at the first line whose trimmed, lower-cased
    ''' text contains "backup". It returns False if the file is missing, cannot be opened, or has no
    ''' such line.
    ''' </summary>
    Private Function SysFileHasBeenBackedUp(ByVal sPath As String) As Boolean
        If System.IO.File.Exists(sPath) = False Then Return False

        Dim tmpReader As StreamReader = Nothing
        Try
            tmpReader = My.Computer.FileSystem.OpenTextFileReader(sPath)
        Catch ex As Exception
            tmpReader = Nothing
        End Try
        If tmpReader Is Nothing Then Return False

        Dim sLine As String = String.Empty
        Dim bFoundBackupStamp As Boolean = False
        ' The loop ends either on a match or when ReadLine returns Nothing at end of file; both
        ' exits are taken explicitly inside the body.
        Do
            sLine = tmpReader.ReadLine
            If sLine IsNot Nothing Then
                If sLine.Trim.ToLower.Contains("backup") Then
                    bFoundBackupStamp = True
                    Exit Do
                Else
                    'skip
                End If
            Else
                bFoundBackupStamp = False
                Exit Do
            End If
        Loop Until sLine Is Nothing Or bFoundBackupStamp = True

        ' The reader is closed on both normal exits before the result is returned.
        tmpReader.Close()

        Return bFoundBackupStamp

    End Function
    ''' <summary>
    ''' Sets bWarnUser True when one of three value names under the DirectShow Preferred key holds a
    ''' value other than the expected one. The values are checked in order, and the first mismatch
    ''' stops the chain. A read error or an empty value at any step clears the warning and stops.
    ''' Only when all three match does the method end with bWarnUser False.
    ''' </summary>
    Private Sub VerifyWindowsHacks(ByRef bWarnUser As Boolean)
        Dim reg64bit As String = ""
        Dim bErrorOpeningKey As Boolean = False
        Try
            ' GetValue with a default of "" makes a missing value read as empty, which is treated
            ' as nothing to check.
            reg64bit = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{e06d8026-db46-11cf-b4d1-00805f6cbbea}", ""))
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred (e06d8026-db46-11cf-b4d1-00805f6cbbea)]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred (e06d8026-db46-11cf-b4d1-00805f6cbbea)]", True)
            End If
            bErrorOpeningKey = True
        End Try
        If bErrorOpeningKey = True Then
            bWarnUser = False
            Exit Sub
        End If
        If reg64bit <> "" Then
            ' The comparison trims and upper-cases the stored value, so differences in case or
            ' surrounding spaces in the registry do not trigger a warning.
            If reg64bit.Trim.ToUpper <> "{EE30215D-164F-4A92-A4EB-9D4C13390F9F}" Then
                LOG.AddMSG("Verify Registry Settings->{e06d8026-db46-11cf-b4d1-00805f6cbbea}", True)
                bWarnUser = True
            Else
                bWarnUser = False
            End If
        Else
            bWarnUser = False
            Exit Sub
        End If

        ' The second value is read only when the first one matched. The first and second values
        ' are compared against the same expected value.
        If bWarnUser = False Then
            reg64bit = ""
            Try
                reg64bit = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{31435641-0000-0010-8000-00AA00389B71}", ""))
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({31435641-0000-0010-8000-00AA00389B71})]" & ex.Message.ToString, True)
                Else
                    LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({31435641-0000-0010-8000-00AA00389B71})]", True)
                End If
                bErrorOpeningKey = True
            End Try
            If bErrorOpeningKey = True Then
                bWarnUser = False
                Exit Sub
            End If
            If reg64bit <> "" Then
                If reg64bit.Trim.ToUpper <> "{EE30215D-164F-4A92-A4EB-9D4C13390F9F}" Then
                    LOG.AddMSG("Verify Registry Settings->{31435641-0000-0010-8000-00AA00389B71}", True)
                    bWarnUser = True
                Else
                    bWarnUser = False
                End If
            Else
                bWarnUser = False
                Exit Sub
            End If

            ' The third value is checked last, against a different expected value from the first
            ' two.
            If bWarnUser = False Then
                reg64bit = ""
                Try
                    reg64bit = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{000000FF-0000-0010-8000-00aa00389b71}", ""))
                Catch ex As Exception
                    If ex.Message IsNot Nothing Then
                        LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({000000FF-0000-0010-8000-00aa00389b71})]" & ex.Message.ToString, True)
                    Else
                        LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({000000FF-0000-0010-8000-00aa00389b71})]", True)
                    End If
                    bErrorOpeningKey = True
                End Try
                If bErrorOpeningKey = True Then
                    bWarnUser = False
                    Exit Sub
                End If
                If reg64bit <> "" Then
                    If reg64bit.Trim.ToUpper <> "{E8E73B6B-4CB3-44A4-BE99-4F7BCB96E491}" Then
                        LOG.AddMSG("Verify Registry Settings->{000000FF-0000-0010-8000-00aa00389b71}", True)
                        bWarnUser = True
                    Else
                        bWarnUser = False
                        Exit Sub
                    End If
                Else
                    bWarnUser = False
                    Exit Sub
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Scans every installed service for the name wuauserv and returns True only if it is currently
    ''' Running. It returns False if the service is stopped or not present.
    ''' </summary>
    Private Function IsWindowsUpdateRunning() As Boolean
        Dim myStatus As Boolean = False
        'Enumerate Services
        Dim servicelist() As System.ServiceProcess.ServiceController
        servicelist = System.ServiceProcess.ServiceController.GetServices
        Dim s As System.ServiceProcess.ServiceController
        For Each s In servicelist
            If s.ServiceName = "wuauserv" Then
                If s.Status = ServiceProcess.ServiceControllerStatus.Running Then
                    myStatus = True
                End If
            End If
        Next
        Return myStatus
    End Function
    ''' <summary>
    ''' Asks the wuauserv service to stop and waits up to 5 seconds for the Stopped state. Despite
    ''' the variable name, the TimeSpan is 5 seconds. A timeout or any other exception, such as
    ''' insufficient rights or a missing service, is logged and returns False.
    ''' </summary>
    Private Function StopUpdateService() As Boolean
        Try
            Dim oService As New System.ServiceProcess.ServiceController("wuauserv")
            oService.Stop()
            Dim timeoutInMilSec As New System.TimeSpan(0, 0, 5)
            oService.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Stopped, timeoutInMilSec)
            Return True
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG(ex.Message, True)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writing 4 to the service's Start value sets its start type to disabled. Registry writes
    ''' under HKEY_LOCAL_MACHINE need administrative rights, and any failure is logged and returns
    ''' False.
    ''' </summary>
    Private Function DisableUpdateService() As Boolean
        Try
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\services\wuauserv", "Start", 4)
            Return True ''disabled as start type
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG(ex.Message, True)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Makes the pro-mode data and stats controls visible and picks the switcher panels from the
    ''' in-line mode. The preview and transition-swap panels show in in-line mode, and the logo
    ''' background shows otherwise; the transitions panel is hidden either way.
    ''' </summary>
    Private Sub ShowUIelements_ProMode()
        UcExternalData1.Visible = True
        UcExternalData2.Visible = True
        UcStatCrew1.Visible = True
        UcStatCrew2.Visible = True
        If glob_OutputSettings.AreAnyDevicesIn_InLineMode = True Then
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

#Region "frmUI_FormClosing(...)"
    ''' <summary>
    ''' Asks for confirmation unless Windows itself is closing the form, then tears subsystems down
    ''' in a fixed order. Cancel or No cancels the close before any teardown. In shell-replacement
    ''' mode it finally offers to shut the machine down or start Explorer.
    ''' </summary>
    Private Sub frmUI_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim x As String = ""
        If e IsNot Nothing Then
            ' CloseReason.None has value 0, so it equals Nothing and leaves x empty. Every other
            ' reason becomes its lower-case name; for example, UserClosing becomes "userclosing".
            If e.CloseReason <> Nothing Then x = e.CloseReason.ToString.ToLower
        End If

        LOG.AddMSG("FormClosing [" & x & "]", False)

        ' Only a reason name containing "windows" (WindowsShutDown) skips the confirmation, so a
        ' system shutdown is not blocked by a modal dialog.
        If Not x.ToLower.Contains("windows") Then
            Using dia As New diaMsgBox("Are you sure you would like to CLOSE LaunchPad?",
                            "Confirm Program Close",
                            True,
                            True,
                            False,
                            True,
                            False,
                            1, diaMsgBox.FontSize.Font_16)
                ' The splash form is hidden so it cannot cover the confirmation dialog.
                If fsplash IsNot Nothing Then
                    fsplash.Hide()
                End If

                Dim result As DialogResult = dia.ShowDialog(Me)
                If result = System.Windows.Forms.DialogResult.Cancel _
                Or result = Windows.Forms.DialogResult.No Then
                    ' Setting e.Cancel keeps the form open, and the early exit leaves every timer,
                    ' server and playlist running.
                    e.Cancel = True
                    Exit Sub
                End If
                dia.lblMsg.Text = "Please Wait.."
                dia.Close()
                dia.Dispose()
            End Using
        End If

        ''Disconnect TCP clients
        TCPClientList_Disconnect()

        ''-- Shutdown system timers
        frmUI_Close_Timers()

        ''-- Close the Stats Window
        frmUI_Close_Stats()

        ''-- Close RTD windows
        frmUI_Close_RTD()

        ''-- Close Control Server
        frmUI_Close_TCPServer()

        ''-- Close Playlists and stop animation and clocks
        frmUI_Stop_PlayControls()

        ''-- Stop Audio and close controls
        frmUI_Close_AudioControls()

        ''-- Run Shutdown Scripts
        frmUI_Close_Scripts()

#Region "Run Explorer if on"
        ' In shell-replacement mode the form offers a choice. OK or Yes runs Shutdown.exe with a
        ' 5-second delay, and any other answer starts Explorer, so the user is not left without a
        ' desktop shell after the form closes.
        If glob_ProgramSettings.ShellReplacementMode = True Then
            ' This check runs after all teardown steps, so exiting here skips only the shutdown or
            ' Explorer prompt.
            If Me Is Nothing Or Me.IsDisposed = True Then
                Exit Sub
            End If
            Dim dlgRes As DialogResult = DialogResult.None
            Using dia As New diaMsgBox("Would you like to shutdown the server??" & vbCrLf & "Click NO to Exit to Windows.",
                                           "Shutdown or Exit to Windows",
                                           True,
                                           True,
                                           False,
                                           True,
                                           False,
                                           1, diaMsgBox.FontSize.Font_16)
                dlgRes = dia.ShowDialog(Me)
                dia.Close()
                dia.Dispose()
            End Using
            If dlgRes = Windows.Forms.DialogResult.OK Or dlgRes = Windows.Forms.DialogResult.Yes Then
                System.Diagnostics.Process.Start("Shutdown.exe", "-s -t 5")
            Else
                ''--- Start Explorer
                System.Diagnostics.Process.Start("Explorer.exe")
            End If
        End If
#End Region

    End Sub
    ''' <summary>
    ''' Builds a script runner over MediaDir and runs its shutdown scripts as part of the
    ''' FormClosing sequence.
    ''' </summary>
    Private Sub frmUI_Close_Scripts()
        Dim myscripts As New clsScripts(MediaDir)
        myscripts.RunShutdownScripts()
    End Sub
    ''' <summary>
    ''' Disables the form's preview-format, license and heartbeat timers and the registry watcher's
    ''' read timer, so none of them fires during the rest of the teardown.
    ''' </summary>
    Private Sub frmUI_Close_Timers()
        tmrGetPreviewVideoFormat.Enabled = False
        tmrLicenseCheck.Enabled = False
        tmr1SecondHeatbeat.Enabled = False
        UcRegKeyWatcher1.tmrReadKeys.Enabled = False
    End Sub
    ''' <summary>
    ''' Asks both external-data controls to close their translators.
    ''' </summary>
    Private Sub frmUI_Close_RTD()
        UcExternalData1.CloseTranslator()
        UcExternalData2.CloseTranslator()
    End Sub
    ''' <summary>
    ''' Stops the XML-load and block-move timers on each stats control that exists.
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
    ''' Clearing ServerListening on both TCP control instances stops them accepting control
    ''' connections.
    ''' </summary>
    Private Sub frmUI_Close_TCPServer()
        UcExternalCntrl_TCP1.ServerListening = False
        UcExternalCntrl_TCP2.ServerListening = False
    End Sub
    ''' <summary>
    ''' For every play control, stops the four plate and bug playlists, disables and stops its
    ''' drawing and playlist timers, and requests cancellation of both database workers. Each
    ''' control has its own Try, so a failure on one is logged and the loop continues with the next.
    ''' </summary>
    Private Sub frmUI_Stop_PlayControls()
        Dim index As Short = 0
        ''---- stop multiview 
        ''---- disable clip loop stuff
        ''---- relax.
        If ucPlayCntrl Is Nothing Then Exit Sub
        For index = 0 To ucPlayCntrl.Length - 1
            Try
                If ucPlayCntrl(index) IsNot Nothing Then
                    ucPlayCntrl(index).StopPlayList(_3DLayers.BACK_PLATE)
                    ucPlayCntrl(index).StopPlayList(_3DLayers.FRONT_PLATE)
                    ucPlayCntrl(index).StopPlayList(_3DLayers.BACK_BUG)
                    ucPlayCntrl(index).StopPlayList(_3DLayers.FRONT_BUG)
                    With ucPlayCntrl(index)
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
                    ' CancelAsync only requests cancellation; the workers are not waited on here.
                    ucPlayCntrl(index).db_BG_bgWorker.CancelAsync()
                    ucPlayCntrl(index).db_FG_bgWorker.CancelAsync()
                    ucPlayCntrl(index).tmrBGClipProperties.Stop()
                    ucPlayCntrl(index).tmrFGClipProperties.Stop()
                    ucPlayCntrl(index).tmrDraw_BGOverlay.Stop()
                    ucPlayCntrl(index).tmrDraw_FGOverlay.Stop()
                    ucPlayCntrl(index).tmrTOD_Date_VBLs.Stop()
                End If
            Catch ex As Exception
                If String.IsNullOrEmpty(ex.Message) = False Then
                    LOG.AddMSG("Closing Form, frmUI_Close_PlayControls: " & ex.Message, False)
                End If
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Stops audio playback before disposing the audio control. After this the control cannot be
    ''' used, which is why it comes near the end of FormClosing.
    ''' </summary>
    Private Sub frmUI_Close_AudioControls()
        Uc_Audio1.StopAudio()
        Uc_Audio1.Dispose()
    End Sub
#End Region

End Class
