' Checks the licence and system settings at startup, opens a live capture input for each sign's
' layout, and sizes and arranges the main window's controls. OpenVideoDevices walks the layouts in
' tmpLOCntnr by sign index k, sets the live layer's resize, transition and easing, opens the
' input, and updates the matching ucPlayCntrl(k) live label. LicenseEULACheck and the registry and
' service helpers report their outcome through Boolean results and ByRef warning flags, reading
' shared settings from glob_ProgramSettings and glob_BlackmagicSetings. SetupUISize sets the form
' width, which ArrangeUIElements then reads to choose a fixed-pixel layout, so it must run first.
Option Explicit On
Imports System.IO.File
Imports System.IO.Stream
Imports MySql.Data.MySqlClient
Imports System.Windows
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ServiceProcess

Partial Public Class frmUI
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False if there are no layouts or if any live input fails to open. In that case it
    ''' stops at once and leaves later layouts untouched. Otherwise it returns True, including when
    ''' it stops early at a Nothing entry. The sign index k is the layout's position in the array.
    ''' </summary>
    Public Function OpenVideoDevices() As Boolean

        Dim lo As New cls3DDisplayLayout
        Dim k As Short
        Dim ret As Boolean
        Dim pOfLayouts As cls3DDisplayLayout

        LOG.AddMSG("[DEBUG] Entering OpenCapture Loop ---------->", False)

        ' A Nothing container, a Nothing array or an empty array all count as failure, so callers
        ' get False before any device work is done.
        If tmpLOCntnr Is Nothing Then Return False
        If tmpLOCntnr.Layouts Is Nothing Then Return False
        If tmpLOCntnr.Layouts.Length = 0 Then Return False

        k = 0
        For Each pOfLayouts In tmpLOCntnr.Layouts

            ' Layouts past _MaxAllowedSignIndex are skipped, but k still increments, so each later
            ' layout keeps its array position as its index. For example, with a maximum of 1 and
            ' three layouts, indexes 0 and 1 are processed and index 2 is ignored.
            If k <= _MaxAllowedSignIndex Then

                ' The first Nothing layout ends the whole loop, so no later layout is examined and
                ' the function still returns True.
                If pOfLayouts Is Nothing Then Exit For
                LOG.AddMSG("[DEBUG] modGlobals->Layout has Live Enabled = " & pOfLayouts.bShowLive.ToString, False)

                If pOfLayouts.bShowLive = True Then    'Live input is part of the layout. Open capture device   

                    'Check for capture card exists in system
                    If glob_BlackmagicSetings.IsCaptureCardInstalled = True Then

                        ' The resize option defaults to ZoomAndCrop and switches to Stretch only
                        ' when bStretchLive is set. Both branches use the same Crossfade
                        ' transition and InCubic easing, so only the resize option differs.
                        If pOfLayouts.bStretchLive = False Then     'Go With ZoomAndCrop For defualt Live setting
                            LOG.AddMSG("[INFO] Setting NextClip Resize method for Sign " & k.ToString & ", Layer 0 'LiveVideo'  to _ZoomAndCrop", False)
                            mvp.setClipResizeOption(k, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)

                            mvp.setNextClipTransition(k, _3DLayers.LIVE, "Crossfade", 1)
                            mvp.setNextClipEasingCurve(k, _3DLayers.LIVE, "InCubic", 0, 0, 0)

                        Else                                        'Otherwise set to Stretch
                            LOG.AddMSG("[INFO] Setting Next Clip Resize method for Sign " & k.ToString & ", Layer 1 'LiveVideo' to _Stretch", False)
                            mvp.setClipResizeOption(k, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)

                            mvp.setNextClipTransition(k, _3DLayers.LIVE, "Crossfade", 1)
                            mvp.setNextClipEasingCurve(k, _3DLayers.LIVE, "InCubic", 0, 0, 0)

                        End If

                        '*** Determines which multiviewer switcher input we will read from -> ie Input 1
                        If glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then

                            ' An empty selected input is replaced with Input1 and written back to
                            ' the shared settings, so the live label set below reads the same
                            ' input that was opened.
                            If glob_BlackmagicSetings.Switcher_SelectedInput = "" Then glob_BlackmagicSetings.Switcher_SelectedInput = glob_BlackmagicSetings.Switcher_Input1
                            LOG.AddMSG("Opening SDI v2.0 for DVI rendering from " & glob_BlackmagicSetings.Switcher_SelectedInput & " for SignIndex " & k.ToString & " Layer = LIVE", False)
                            LOG.AddMSG("modGlobals->Opening Video Device. DeInterlacing = [" & pOfLayouts.bDeInterlaceLive.ToString & "]", False)
                            ret = mvp.openVideoDevice2(k, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_SelectedInput, pOfLayouts.bDeInterlaceLive, 0, 0)


                        Else
                            LOG.AddMSG("[DEBUG] Opening SDI v1.0 for DVI rendering from " & glob_BlackmagicSetings.Switcher_Input1 & " for SignIndex " & k.ToString & " Layer = LIVE", False)
                            LOG.AddMSG("modGlobals->Opening Video Device. DeInterlacing = [" & pOfLayouts.bDeInterlaceLive.ToString & "]", False)

                            '#### [LIVE VIDEO LAYER 2]
                            ret = mvp.openVideoDevice2(k, _3DLayers.LIVE, glob_BlackmagicSetings.Switcher_Input1, pOfLayouts.bDeInterlaceLive, 0, 0)

                        End If

                        ' Blocks the calling thread for one second after each open, so opening N
                        ' live layouts adds at least N seconds.
                        System.Threading.Thread.Sleep(1000)
                        LOG.AddMSG("[DEBUG] Open camera for DVI returned " & ret.ToString, False)


                        ' Any failed open aborts the loop. No live label is updated for this sign
                        ' or any sign after it.
                        If ret = False Then

                            Return False

                        End If


                        'Update Uc_PlayControl Live info ---> So that we know whos ON AIR
                        'Works on multiviewr as well
                        If pOfLayouts.bStretchLive = False Then     'Go With ZoomAndCrop For defualt Live setting
                            ' The same resize, transition and easing settings are applied again
                            ' after the device has opened, using the same bStretchLive choice as
                            ' before the open.
                            LOG.AddMSG("[INFO] Setting NextClip Resize method for Sign " & k.ToString & ", Layer 0 'LiveVideo'  to _ZoomAndCrop", False)
                            mvp.setClipResizeOption(k, _3DLayers.LIVE, _ResizeOptions._ZoomAndCrop, 1)

                            mvp.setNextClipTransition(k, _3DLayers.LIVE, "Crossfade", 1)
                            mvp.setNextClipEasingCurve(k, _3DLayers.LIVE, "InCubic", 0, 0, 0)

                        Else                                        'Otherwise set to Stretch
                            LOG.AddMSG("[INFO] Setting Next Clip Resize method for Sign " & k.ToString & ", Layer 1 'LiveVideo' to _Stretch", False)
                            mvp.setClipResizeOption(k, _3DLayers.LIVE, _ResizeOptions._Stretch, 1)

                            mvp.setNextClipTransition(k, _3DLayers.LIVE, "Crossfade", 1)
                            mvp.setNextClipEasingCurve(k, _3DLayers.LIVE, "InCubic", 0, 0, 0)

                        End If


                        ' The input chosen here uses the same condition as the open above, so the
                        ' label names the input that was actually opened.
                        If glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then
                            ucPlayCntrl(k).SetLiveDesc(glob_BlackmagicSetings.Switcher_SelectedInput, ret)
                        Else
                            ucPlayCntrl(k).SetLiveDesc(glob_BlackmagicSetings.Switcher_Input1, ret)
                        End If


                        ' Assigning Nothing to a Boolean sets it to False, which clears the result
                        ' before the next layout.
                        ret = Nothing

                    Else 'No capture card installed on system -> Can't sample layout with live enabled

                        LOG.AddMSG("[DEBUG] modGlobals->Layout has Live Enabled, but No Capture card is installed.", False)
                        ' The live label is cleared when live is requested but no capture card is
                        ' present, the same as for a layout without live.
                        ucPlayCntrl(k).SetLiveDesc("", False)

                    End If

                Else 'Layout no longer live. Prevent current stale

                    'Update Uc_PlayControl Live info ---> So that we know no one is live
                    ucPlayCntrl(k).SetLiveDesc("", False)

                End If

            End If

            'Increment the counter
            k = k + 1
        Next
        Return True

    End Function

    ''' <summary>
    ''' Returns True only when LicenseCheck passes and the key file exists with non-blank content.
    ''' In that case it either skips the EULA check or the EULA is already agreed or accepted now.
    ''' Every other path returns False.
    ''' </summary>
    Private Function LicenseEULACheck() As Boolean

        'Verify License File is present
        If LicenseCheck() = False Then
            ' If the form is already disposed, it returns False without trying to show the licence
            ' dialog on it.
            With Me
                If Me Is Nothing Then Return False
                If Me.IsDisposed = True Then Return False
            End With
            Dim ret As DialogResult
            Using msgDia As New diaMsgBox("Software license file is INVALID." & vbCrLf & "Please contact ObraVia at " & vbCrLf & "www.obravia.example or " & vbCrLf & " 1-555-555-0100", "License Error", True, True, False, True, False, 1)
                ret = msgDia.ShowDialog(Me)
                msgDia.Dispose()
            End Using
            Return False
        End If

        'Verify EULA has been read
        Dim sPath As String
        ' The file under LocalApplicationData is read as text rather than loaded. Its trimmed
        ' content decides whether the EULA check applies.
        sPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\lpcfg32.dll"

        If System.IO.File.Exists(sPath) = True Then

            Dim sExistingKey As String
            sExistingKey = System.IO.File.ReadAllText(sPath)
            If sExistingKey.Trim <> "" Then
                sExistingKey = sExistingKey.Trim
                ' Content containing "/", "\" or "-" returns True without looking at EULA_Agreed.
                ' For example, "ab-12" passes straight through, while "ab12" goes on to the EULA
                ' check.
                If Not (sExistingKey.Contains("/") Or sExistingKey.Contains("\") Or sExistingKey.Trim.Contains("-")) Then

                    If glob_ProgramSettings.EULA_Agreed = False Then
                        With New diaEULA
                            Dim ret As DialogResult
                            ret = .ShowDialog(Me)

                            ' Only OK or Yes counts as acceptance. The agreement is then saved
                            ' right away, so the dialog is not shown on the next start. Cancel, No
                            ' or closing the dialog returns False.
                            If ret = Windows.Forms.DialogResult.OK Or ret = Windows.Forms.DialogResult.Yes Then

                                glob_ProgramSettings.EULA_Agreed = True
                                SaveGlobProgramSettings()

                                Return True

                            Else
                                Return False
                            End If

                        End With
                    Else
                        Return True
                    End If

                Else
                    Return True
                End If

            Else
                'We have no license -> Close program
                Return False
            End If

        Else
            ' A missing key file fails the check the same way as blank content.
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sets bShowWarning and, only when it is True, sSincelastBackup. It measures days since the
    ''' last write time of the marker file in the clip directory. A missing file or a year before
    ''' 2000 gives no warning.
    ''' </summary>
    Private Sub BackupServer_CheckLastBackup(ByRef bShowWarning As Boolean, ByRef sSincelastBackup As String)

        Dim dt As DateTime, nd As Date, elapsed_days As Long
        Dim sPath As String
        sPath = glob_ProgramSettings.ClipDirectory
        ' The trailing backslash is added only when it is missing, so "D:\Clips" and "D:\Clips\"
        ' both lead to "D:\Clips\_LaunchpadRoot.sys".
        If sPath.EndsWith("\") = False Then
            sPath = sPath & "\"
        End If
        sPath = sPath & "_LaunchpadRoot.sys"

        If System.IO.File.Exists(sPath) = True Then
            dt = System.IO.File.GetLastWriteTime(sPath)

            If dt.Year < 2000 Then          'DO Nothing if error in date time
                bShowWarning = False

            Else
                nd = Now
                ' DateDiff by day counts calendar-day boundaries crossed, not whole 24-hour
                ' periods. A write at 23:00 on day 1 checked at 00:30 on day 4 counts 3 days and
                ' warns, even though only about 49 hours have passed.
                elapsed_days = DateDiff(DateInterval.Day, dt, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If elapsed_days > 2 Then
                    bShowWarning = True             'show warning
                    sSincelastBackup = elapsed_days.ToString
                Else
                    bShowWarning = False
                End If
            End If

        Else
            bShowWarning = False
        End If

    End Sub

    ''' <summary>
    ''' Checks three DirectShow preferred-filter values in a fixed order and stops at the first
    ''' mismatch with bWarnUser True. A read error or an empty or missing value sets it False and
    ''' skips any checks still to come.
    ''' </summary>
    Private Sub VerifyWindowsHacks(ByRef bWarnUser As Boolean)

        Dim sVal As String = ""
        Dim bFailedToReadRegistryValue As Boolean = False

        'Test Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred({e06d8026-db46-11cf-b4d1-00805f6cbbea})]
        '-> Check Default (Sound Data Interface) is set to {ee30215d-164f-4a92-a4eb-9d4c13390f9f}
        Try
            ' GetValue returns Nothing when the key is missing. VB treats Nothing as equal to "",
            ' so the empty-value branch below also covers a missing key.
            sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{e06d8026-db46-11cf-b4d1-00805f6cbbea}", "")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred (e06d8026-db46-11cf-b4d1-00805f6cbbea)]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred (e06d8026-db46-11cf-b4d1-00805f6cbbea)]", True)
            End If
            bFailedToReadRegistryValue = True
        End Try

        ' A read failure is logged but does not warn the user, and the remaining checks are not
        ' run.
        If bFailedToReadRegistryValue = True Then bWarnUser = False : Exit Sub

        If sVal <> "" Then
            ' The comparison trims and uppercases the value, so the stored GUID matches whatever
            ' its case or surrounding spaces.
            If sVal.Trim.ToUpper <> "{EE30215D-164F-4A92-A4EB-9D4C13390F9F}" Then
                LOG.AddMSG("Verify Registry Settings->{e06d8026-db46-11cf-b4d1-00805f6cbbea}", True)
                bWarnUser = True
            Else
                bWarnUser = False
            End If
        Else
            bWarnUser = False
            Exit Sub
        End If
        ' A mismatch on an earlier check ends the method, so at most one registry mismatch is
        ' logged per call.
        If bWarnUser = True Then Exit Sub

        'Test Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred({31435641-0000-0010-8000-00AA00389B71})]
        '-> Check Audio Capture Graph Buildeer is set to {ee30215d-164f-4a92-a4eb-9d4c13390f9f}
        sVal = ""
        Try
            sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{31435641-0000-0010-8000-00AA00389B71}", "")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({31435641-0000-0010-8000-00AA00389B71})]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({31435641-0000-0010-8000-00AA00389B71})]", True)
            End If
            bFailedToReadRegistryValue = True
        End Try

        If bFailedToReadRegistryValue = True Then bWarnUser = False : Exit Sub

        If sVal <> "" Then
            If sVal.Trim.ToUpper <> "{EE30215D-164F-4A92-A4EB-9D4C13390F9F}" Then
                LOG.AddMSG("Verify Registry Settings->{31435641-0000-0010-8000-00AA00389B71}", True)
                bWarnUser = True
            Else
                bWarnUser = False
            End If
        Else
            bWarnUser = False
            Exit Sub
        End If
        If bWarnUser = True Then Exit Sub

        'Test Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred({000000FF-0000-0010-8000-00aa00389b71})]
        '-> Check MPEG audio decoder is set to {e8e73b6b-4cb3-44a4-be99-4f7bcb96e491}
        sVal = ""
        Try
            sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred", "{000000FF-0000-0010-8000-00aa00389b71}", "")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({000000FF-0000-0010-8000-00aa00389b71})]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("Verify Registry Settings->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\DirectShow\Preferred ({000000FF-0000-0010-8000-00aa00389b71})]", True)
            End If
            bFailedToReadRegistryValue = True
        End Try

        If bFailedToReadRegistryValue = True Then bWarnUser = False : Exit Sub

        If sVal <> "" Then
            If sVal.Trim.ToUpper <> "{E8E73B6B-4CB3-44A4-BE99-4F7BCB96E491}" Then
                LOG.AddMSG("Verify Registry Settings->{000000FF-0000-0010-8000-00aa00389b71}", True)
                bWarnUser = True
            Else
                bWarnUser = False
            End If
        Else
            bWarnUser = False
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The result is True only after a read that needs no further handling. Read failure returns
    ''' False with bWarnUser False. "0" sets bWarnUser True and returns True. An empty or missing
    ''' value returns False. Any other non-empty value, such as "1", also returns False and leaves
    ''' the caller's bWarnUser as it was.
    ''' </summary>
    Private Function reportEWF_State(ByRef bWarnUser As Boolean) As Boolean

        Dim bFailedToReadRegistryValue As Boolean = False
        Dim bEnableWarning As Boolean
        Dim sVal As String = ""

        Try
            sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\ewf\Parameters\Protected\Volume0", "Enabled", "")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("CheckEWF_WindowsUpdate->Error Opening Key [HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\ewf\Parameters\Protected\Volume0]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("CheckEWF_WindowsUpdate->Error Opening Key [HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\ewf\Parameters\Protected\Volume0] ", True)
            End If
            bFailedToReadRegistryValue = True
        End Try

        If bFailedToReadRegistryValue = True Then bWarnUser = False : Return False

        ' In VB, "" compares equal to Nothing, so an empty string takes the Else branch and
        ' returns bEnableWarning. That variable is never assigned, so it holds its default False.
        If sVal <> Nothing Then

            LOG.AddMSG("EWFCheck-> EWF State = " & sVal, False)

            If String.IsNullOrEmpty(sVal) = False Then
                If sVal.Trim.ToUpper = "0" Then
                    bWarnUser = True
                    Return True
                End If
            Else
                bWarnUser = False
                Return True
            End If

        Else
            Return bEnableWarning
        End If

    End Function

    ''' <summary>
    ''' Returns True only if a service named wuauserv exists and is Running. Finishing the loop
    ''' without a match returns the Boolean default, False.
    ''' </summary>
    Private Function IsWindowsUpdateRunning() As Boolean

        For Each service As ServiceController In ServiceController.GetServices()
            If service.ServiceName = "wuauserv" AndAlso service.Status = ServiceControllerStatus.Running Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns True only if the service reaches Stopped within 5 seconds. A timeout from
    ''' WaitForStatus, or an error from Stop itself (for example when the service is not running),
    ''' is logged and returns False.
    ''' </summary>
    Private Function StopUpdateService() As Boolean

        Try
            Dim ObjSvc As New ServiceController("wuauserv")
            ObjSvc.Stop()

            Dim tSpan As New TimeSpan(0, 0, 5)
            ObjSvc.WaitForStatus(ServiceControllerStatus.Stopped, tSpan)
            Return True

        Catch ex As Exception
            If ex.Message IsNot Nothing Then LOG.AddMSG(ex.Message, True)
            Return False
        End Try

    End Function

    Private Function DisableUpdateService() As Boolean

        Try
            ' The integer is written as a DWORD to the service's Start value under HKLM. An
            ' exception, such as missing rights to write there, is logged and returns False.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\services\wuauserv", "Start", 4)
            Return True
        Catch ex As Exception
            If ex.Message IsNot Nothing Then LOG.AddMSG(ex.Message, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Warns (bWarnUser True, returns True) only when Enabled is "1" and AUOptions is non-empty and
    ''' not "1". For example, "1" and "4" warn, while "1" and "1" return False and leave bWarnUser
    ''' unchanged. A failure to read either value returns False with bWarnUser False.
    ''' </summary>
    Private Function CheckEWF_WindowsUpdate(ByRef bWarnUser As Boolean) As Boolean

        Dim bFailedToReadRegistryValue As Boolean = False
        Dim bEnableWarning As Boolean
        Dim sVal As String = ""
        Dim sVal2 As String = ""

        Try
            sVal = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\ewf\Parameters\Protected\Volume0", "Enabled", "")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("CheckEWF_WindowsUpdate->Error Opening Key [HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\ewf\Parameters\Protected\Volume0]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("CheckEWF_WindowsUpdate->Error Opening Key [HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Services\ewf\Parameters\Protected\Volume0] ", True)
            End If
            bFailedToReadRegistryValue = True
        End Try

        If bFailedToReadRegistryValue = True Then bWarnUser = False : Return False

        Try
            sVal2 = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate\Auto Update", "AUOptions", "")
        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                LOG.AddMSG("CheckEWF_WindowsUpdate->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate\Auto Update]" & ex.Message.ToString, True)
            Else
                LOG.AddMSG("CheckEWF_WindowsUpdate->Error Opening Key [HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\WindowsUpdate\Auto Update] ", True)
            End If
            bFailedToReadRegistryValue = True
        End Try

        If bFailedToReadRegistryValue = True Then bWarnUser = False : Return False

        ' If either value is empty or missing, the Else branch returns the unassigned
        ' bEnableWarning, which is False, and bWarnUser is not touched.
        If Not sVal = Nothing And Not sVal2 = Nothing Then

            LOG.AddMSG("EWFCheck-> EWF State = " & sVal & ", WindowsUpdate State = " & sVal2, False)

            If String.IsNullOrEmpty(sVal) = False And String.IsNullOrEmpty(sVal2) = False Then
                If sVal.Trim.ToUpper = "1" And Not sVal2.Trim.ToUpper = "1" Then
                    bWarnUser = True
                    Return True
                End If
            Else
                bWarnUser = False
                Return True
            End If
        Else
            Return bEnableWarning
        End If

    End Function

    ''' <summary>
    ''' Makes the tab strip match Panel1 in width and left edge, then fits the side controls to the
    ''' right edge of Panel1 when there is room.
    ''' </summary>
    Private Sub CenterControlsinForm()

        gboxTabSelect.Width = Panel1.Width

        gboxTabSelect.Location = New System.Drawing.Point(Panel1.Location.X, gboxTabSelect.Location.Y)

        Dim iTmp As Decimal = gboxTabSelect.Width / (glob_MaxNumberTabs + 1)
        Dim iBtnSize As Integer = Math.Floor(iTmp)
        SetPanelByRbtn(1)
        Dim iSampleWid As Object, iOffset As Integer
        iSampleWid = gboxTabSelect.Width - (iBtnSize * (glob_MaxNumberTabs + 1))
        iOffset = iSampleWid / 2

        Dim iOrigin As Integer = 0
        iOrigin = Panel1.Location.X

        'Space Between GroupBox controls and uc exData and stats and  audio
        If (Panel1.Width - UcExternalData1.Width) >= gbox_Previews.Width Then

            gbox_Previews.Location = New System.Drawing.Point(iOrigin, gbox_Previews.Location.Y)
            ' Each side control is right-aligned to Panel1's right edge. For example, with Panel1
            ' at X 0 and width 1241, a 230-wide control lands at X 1011.
            UcExternalData1.Location = New System.Drawing.Point(Panel1.Width + Panel1.Location.X - UcExternalData1.Width, UcExternalData1.Location.Y)
            UcExternalData2.Location = New System.Drawing.Point(Panel1.Width + Panel1.Location.X - UcExternalData2.Width, UcExternalData2.Location.Y)
            UcStatCrew1.Location = New System.Drawing.Point(Panel1.Width + Panel1.Location.X - UcStatCrew1.Width, UcStatCrew1.Location.Y)
            UcStatCrew2.Location = New System.Drawing.Point(Panel1.Width + Panel1.Location.X - UcStatCrew2.Width, UcStatCrew2.Location.Y)
            Uc_Audio1.Location = New System.Drawing.Point(Panel1.Width + Panel1.Location.X - Uc_Audio1.Width, Uc_Audio1.Location.Y)
            ' gbox_Previews is stretched to end where UcExternalData1 begins, so the two do not
            ' overlap.
            gbox_Previews.Width = UcExternalData1.Location.X - gbox_Previews.Location.X

        End If

    End Sub

    ''' <summary>
    ''' Reads glob_ProgramSettings.frmUISize as "WIDTHxHEIGHT". For example, "1440x900" gives 1440
    ''' by 900. The split uses lowercase x only, so "1440X900", a third part or a non-number falls
    ''' back to the default.
    ''' </summary>
    Private Sub SetupUISize()

        'Verify assigned UI size is in Proper format

        Dim bValueError As Boolean = False
        Dim iWidth As Integer, iHeight As Integer
        iWidth = 0 : iHeight = 0

        If glob_ProgramSettings IsNot Nothing Then
            If glob_ProgramSettings.frmUISize.Trim <> "" Then
                If glob_ProgramSettings.frmUISize.Trim.Contains("x") Then
                    Dim sSize() As String = glob_ProgramSettings.frmUISize.Trim.Split("x")
                    If sSize.Length = 2 Then
                        If sSize(0) IsNot Nothing Then
                            If IsNumeric(sSize(0)) Then
                                Try
                                    iWidth = sSize(0)
                                Catch ex As Exception
                                    bValueError = True
                                End Try
                            Else
                                bValueError = True
                            End If
                        Else
                            bValueError = True
                        End If
                        If sSize(1) IsNot Nothing Then
                            If IsNumeric(sSize(1)) Then
                                Try
                                    iHeight = sSize(1)
                                Catch ex As Exception
                                    bValueError = True
                                End Try
                            Else
                                bValueError = True
                            End If
                        Else
                            bValueError = True
                        End If
                    Else
                        bValueError = True
                    End If
                Else
                    bValueError = True
                End If
            Else
                bValueError = True
            End If
        Else
            bValueError = True
        End If

        ' A zero or negative width or height is treated the same as a parse error and falls back
        ' to the default.
        If bValueError = False And iWidth > 0 And iHeight > 0 Then
            LOG.AddMSG("Setting frmUI size to " & iWidth.ToString & "x" & iHeight.ToString & " Based on PGMSettings.", False)
            Me.Width = iWidth : Me.Height = iHeight
        Else
            ' A bad or non-positive size is replaced by 1280x1024, and that value is written back
            ' to the saved settings when they are loaded.
            LOG.AddMSG("Setting frmUI size to 1280x1024 default size. Error in reading UI size setting", True)
            Me.Width = 1280 : Me.Height = 1024
            If glob_ProgramSettings IsNot Nothing Then
                glob_ProgramSettings.frmUISize = "1280x1024"
                SaveGlobProgramSettings()
            End If
        End If

        ' The form is always moved to the screen's top-left corner, whichever size was chosen.
        Me.Top = 0 : Me.Left = 0
        Me.Update()

    End Sub

    ''' <summary>
    ''' Reads Me.Width, so it must run after SetupUISize. Only widths 1280, 1440, 1600 and 1920 have
    ''' a layout, and any other width leaves the controls where they are.
    ''' </summary>
    Private Sub ArrangeUIElements()

        'Resize UI controls according to selected Resolution UI Size
        If Me.Width = 1280 Then
            Setup_1280x1024_UI()

        ElseIf Me.Width = 1440 Then
            Setup_1440x900_UI()

        ElseIf Me.Width = 1600 Then
            Setup_1600x900_UI()

        ElseIf Me.Width = 1920 Then
            Setup_1920x1080_UI()
        End If

        Me.Update()

    End Sub

    ''' <summary>
    ''' Mini mode keeps only the first data and stats controls and the audio control. It always
    ''' hides the input preview panel.
    ''' </summary>
    Private Sub HideUIelements_miniMode()

        UcExternalData1.Visible = True : UcExternalData2.Visible = False
        UcStatCrew1.Visible = True : UcStatCrew2.Visible = False
        InputPreviewSidePanel.Visible = False
        Uc_Audio1.Visible = True

    End Sub

    Private Sub ShowUIelements_ProMode()

        UcExternalData1.Visible = True : UcExternalData2.Visible = True
        UcStatCrew1.Visible = True : UcStatCrew2.Visible = True
        ' The input preview panel is shown only when switcher mode is both supported and enabled,
        ' matching the condition OpenVideoDevices uses to pick the switcher input.
        If glob_BlackmagicSetings.IsSwitcherModeSupported = True And glob_BlackmagicSetings.EnableSwitcherMode = True Then
            InputPreviewSidePanel.Visible = True
        Else
            InputPreviewSidePanel.Visible = False
        End If
        refreshMe()

        Uc_Audio1.Visible = True

    End Sub


#Region "UI->UI Elements Resize"

    ''' <summary>
    ''' All positions are fixed pixels. The right column at X 1040 stacks with a 1-pixel gap:
    ''' 28+38+1=67, 67+38+1=106, 106+80+1=187 and 187+29+1=217.
    ''' </summary>
    Private Sub Setup_1280x1024_UI()

        'gBox_Preview
        gbox_Previews.Size = New System.Drawing.Size(1280, 305 + 0)
        gbox_Previews.Location = New System.Drawing.Point(0, 24)
        'UcExternalData1
        UcExternalData1.Size = New System.Drawing.Size(230, 38)
        UcExternalData1.Location = New System.Drawing.Point(1040, 28)
        'UcExternalData2
        UcExternalData2.Size = New System.Drawing.Size(230, 38)
        UcExternalData2.Location = New System.Drawing.Point(1040, 67)
        'UcStats1
        UcStatCrew1.Size = New System.Drawing.Size(230, 80)
        UcStatCrew1.Location = New System.Drawing.Point(1040, 106)
        'UcStats2
        UcStatCrew2.Size = New System.Drawing.Size(230, 29)
        UcStatCrew2.Location = New System.Drawing.Point(1040, 187)
        'Uc_Audio1
        Uc_Audio1.Size = New System.Drawing.Size(230, 106)
        Uc_Audio1.Location = New System.Drawing.Point(1040, 217)

        Dim iOffset As Integer = 0
        ' In mini mode or with switcher mode off, the side panel is not used, so the tab strip and
        ' Panel1 grow from 1130 to 1241 pixels to take its space.
        If glob_ProgramSettings.MiniMode = True Or glob_BlackmagicSetings.EnableSwitcherMode = False Then iOffset = 111

        'gboxTabSelect
        gboxTabSelect.Size = New System.Drawing.Size(1130 + iOffset, 48)
        gboxTabSelect.Location = New System.Drawing.Point(2, 324)
        'Panel1
        Panel1.Size = New System.Drawing.Size(1130 + iOffset, 580 + 0)
        Panel1.Location = New System.Drawing.Point(0, 372)
        'Side Meter
        InputPreviewSidePanel.Size = New System.Drawing.Size(132, 324 + 304)
        ' The side panel sits just right of the default 1130-wide Panel1, starts at the tab
        ' strip's Y of 324, and is 628 pixels tall.
        InputPreviewSidePanel.Location = New System.Drawing.Point(1134, 324)

        SetLocation_ucPerformance_ucScheduler(1280)

    End Sub

#End Region


End Class
