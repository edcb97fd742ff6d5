' Handles startup licensing, a reminder once a warranty date has passed, and setup of four
' external data connections, two XML feed parsers and ten panels of media buttons. LicenseCheck
' reads a key file under the local application data folder. Text with date separators is handled
' as a trial, and a positive integer is checked against the machine IDs. A missing file hands off
' to GetLicenseFromServer, which queries each machine ID online and then falls back to asking the
' user. InitExternalData allows shared memory only when the OS version text passes and the
' warranty date is current. Setup_4_AddUCMediaBtns_NEW sizes ten panels from one throwaway button
' and fills them through Add_ucMediaButtonToPanel.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.XPath
Imports System.Management
Imports System.ServiceProcess

Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports AxMVPLAY25Lib

Imports Bulb
Imports PresentationCore
Imports APNG
Imports WebSocketSharp


Partial Public Class frmUI
    Inherits Form

#Region "     License Stuff     "

    ''' <summary>
    ''' Returns True only for an accepted trial text or a key accepted by
    ''' Validate_UnlockAgainstAllMACs. bReboot is only handed on to GetLicenseFromServer, so the
    ''' caller must read it to learn that a downloaded license needs a restart, since that path
    ''' still returns False here.
    ''' </summary>
    Private Function LicenseCheck(ByRef bReboot As Boolean) As Boolean
        ' One flag serves each Try block below. Every failure returns at once, so a True never
        ' carries over into a later check.
        Dim bTryFailed As Boolean = False


        ' Built only while empty. The file name is appended further down, after the folder check.
        If _LicensePath = "" Then
            'Dont check for no unlocker installed, do NOT look for license if there is no unlocker

            'now search for license file..... create path first...
            Try
                ' Both paths start at the same folder; different file names are appended after the
                ' folder exists.
                _LicensePath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"

            Catch ex As Exception
                bTryFailed = True
            End Try
            If bTryFailed Then
                LOG.AddMSG("Error getting SpecialFolder Path", False)
                Return False
            End If
        End If

        If _ProductVersionPath = "" Then
            Try
                _ProductVersionPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"

            Catch ex As Exception
                bTryFailed = True
            End Try
            If bTryFailed Then
                LOG.AddMSG("Error getting SpecialFolder Path", False)
                Return False
            End If
        End If

        'next look for the folder
        If IO.Directory.Exists(_LicensePath) = False Then
            ' The folder must exist before GetLicenseFromServer writes into it. If it cannot be
            ' created, licensing stops with False.
            Try
                Directory.CreateDirectory(_LicensePath)
            Catch ex As Exception
                bTryFailed = True
            End Try
            If bTryFailed Then
                LOG.AddMSG("Error creating directory " + _LicensePath, False)
                Return False
            End If
        End If

        'now lets look for the file
        _LicensePath += "\lpcfg32.dll"
        ' Appended before the existence check; GetLicenseFromServer writes to these full file
        ' paths.
        _ProductVersionPath += "\lpver.dll"

        If glob_FileExists(_LicensePath) Then
            'it does exist, lets make sure it has proper contents.
            Dim sContents As String = String.Empty
            Try
                ' A read failure becomes an empty string, which lands in the empty-file branch
                ' below and deletes the file.
                sContents = System.IO.File.ReadAllText(_LicensePath).Trim()
            Catch ex As Exception
                sContents = String.Empty
            End Try

            If Not sContents.Trim = "" Then
                'okay read in valid contents, but not a software validation key, it is hopefully a time limited trial
                If sContents.Contains("/") Or sContents.Contains("\") Or sContents.Contains("-") Then
                    ' Any slash, backslash or hyphen marks trial text: a text with "-" comes here,
                    ' while plain digits such as 12345 go to the key branch. The uppercased text
                    ' is stored and saved before its validity is judged.
                    glob_ProgramSettings.SoftwareTempLicense = sContents.Trim.ToUpper
                    SaveGlobProgramSettings()
                    ' When IsDateInTheFuture reports True, returns False and keeps the file.
                    ' Otherwise TrialPeriodValid decides, and a rejected trial deletes the file.
                    If IsDateInTheFuture(sContents) Then
                        Return False
                    Else
                        If TrialPeriodValid(sContents) Then
                            Return True
                        Else
                            LOG.AddMSG("Trial Period invalid. License file will be removed.", True)
                            System.IO.File.Delete(_LicensePath)
                            Return False
                        End If
                    End If
                Else
                    ' -1 marks "no usable number". Integer.TryParse returns False rather than
                    ' throwing, so text such as "abc" or "99999999999" ends up as -1 and is
                    ' reported by the iVersion <= 0 branch without deleting the file.
                    Dim iVersion As Integer = -1
                    Dim bTryFailed2 As Boolean = False
                    Try
                        If Integer.TryParse(sContents, iVersion) = False Then iVersion = -1
                    Catch ex As Exception
                        If LOG IsNot Nothing Then LOG.AddMSG("Contents of license file are improperly formatted 0x01", True)
                        bTryFailed2 = True
                    End Try

                    If bTryFailed2 Then
                        If LOG IsNot Nothing Then LOG.AddMSG("Saved License Key is NOT valid - Removing License File", True)
                        Try
                            File.Delete(_LicensePath)
                        Catch ex As Exception
                            LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
                        End Try
                        Return False
                    Else
                        ' Catches "0" as well as anything TryParse rejected. Negative numbers
                        ' never get here because "-" already sent them to the trial branch.
                        If iVersion <= 0 Then
                            LOG.AddMSG("Contents of license file are improperly formatted 0x02", True)
                            Return False
                        Else
                            ' An accepted key clears the stored trial text and saves settings
                            ' before returning True.
                            If myClsUnlock.Validate_UnlockAgainstAllMACs(iVersion) Then
                                LOG.AddMSG("Saved License Key is valid", False)
                                glob_ProgramSettings.SoftwareTempLicense = ""
                                SaveGlobProgramSettings()
                                Return True
                            Else
                                ' Deleting the file means the next LicenseCheck finds it missing
                                ' and goes to GetLicenseFromServer.
                                LOG.AddMSG("Saved License Key is NOT valid to this hardware- Removing License File", True)
                                Try
                                    File.Delete(_LicensePath)
                                Catch ex As Exception
                                    LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
                                End Try

                                Return False
                            End If
                        End If
                    End If
                End If
            Else
                ' An empty, whitespace-only or unreadable file is removed for the same reason: the
                ' next run takes the missing-file path.
                LOG.AddMSG("License file is NULL - Removing License File", False)
                Try
                    File.Delete(_LicensePath)
                Catch ex As Exception
                    LOG.AddMSG("Tried to delete license file. " & ex.Message, True)
                End Try
                LOG.AddMSG("Contents of license file are null.", True)
                Return False
            End If
        Else
            LOG.AddMSG("License file does not exist", True)
            ' The server lookup's result is not used here; this path always returns False, and
            ' bReboot carries the restart request.
            GetLicenseFromServer(bReboot)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Tries each machine ID online, and the first one that returns a non-empty key wins. That key
    ''' is written to the license path, and any product code is written and mapped to a model. The
    ''' user is then told to restart and bCloseLaunchPad is set. When no ID yields a key, the user
    ''' is asked for a numeric key instead.
    ''' </summary>
    Private Function GetLicenseFromServer(ByRef bCloseLaunchPad As Boolean) As Boolean
        Dim sAllMACs() As String = Nothing
        Dim bOkay As Boolean = False
        Dim sLicenseKey As String = ""
        Dim sProductVersion As String = ""
        ' GetMACs fills the array by reference. A False result or an empty array skips straight to
        ' the final Return False.
        If myClsUnlock.GetMACs(sAllMACs) Then
            If sAllMACs Is Nothing = False Then
                If sAllMACs.Length > 0 Then
                    Dim sID As String = ""
                    For Each sID In sAllMACs
                        ' Blank IDs are skipped. Each ID is trimmed and uppercased before it is
                        ' sent, the same form the prompt below shows.
                        If sID IsNot Nothing AndAlso Not String.IsNullOrEmpty(sID) Then
                            LOG.AddMSG("Checking for license using system ID " + sID.Trim.ToUpper, False)
                            ' Reset for each ID so a key or product code from an earlier ID is
                            ' never reused.
                            sLicenseKey = String.Empty
                            sProductVersion = String.Empty
                            If myClsUnlock.CheckLicenseOnline(sLicenseKey, sID.Trim.ToUpper, sProductVersion) Then
                                ' The online check succeeded but returned no key, so the next ID
                                ' is tried.
                                If String.IsNullOrEmpty(sLicenseKey) Then
                                    Continue For
                                Else
                                    Try
                                        ' A failed write is only logged; the flow still goes on to
                                        ' the restart prompt.
                                        File.WriteAllText(_LicensePath, sLicenseKey)
                                    Catch ex As Exception
                                        LOG.AddMSG("Error Writing License File to Path [" + _LicensePath + "]", True)
                                    End Try

                                    ' The product code is optional, and the model is only changed
                                    ' when one came back.
                                    If Not String.IsNullOrEmpty(sProductVersion.Trim) Then
                                        Try
                                            File.WriteAllText(_ProductVersionPath, sProductVersion)
                                        Catch ex As Exception
                                            LOG.AddMSG("Error Writing Product Code to Path [" + _ProductVersionPath + "]", True)
                                        End Try

                                        ' The first character picks the model, ignoring case: "m…"
                                        ' gives MINI, "P…" PRO_3G, "4…" PRO_4k, "C…" CG, and
                                        ' anything else NotSet.
                                        If sProductVersion.Trim.ToUpper.StartsWith("M") Then
                                            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.MINI
                                        ElseIf sProductVersion.Trim.ToUpper.StartsWith("P") Then
                                            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_3G
                                        ElseIf sProductVersion.Trim.ToUpper.StartsWith("4") Then
                                            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.PRO_4k
                                        ElseIf sProductVersion.Trim.ToUpper.StartsWith("C") Then
                                            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.CG
                                        Else
                                            glob_ProgramSettings.LaunchPadVersion = clsProgramSettings.LaunchPad_Models.NotSet
                                        End If
                                    End If

                                    ' Stores the day before today, and it is saved together with
                                    ' any model change.
                                    glob_ProgramSettings.LastCallHomeDate = Now.Date.AddDays(-1)
                                    SaveGlobProgramSettings()
                                    ' A disposed form cannot own the dialog. Returning here leaves
                                    ' bCloseLaunchPad unset even though the license file was
                                    ' written.
                                    If Me Is Nothing Or Me.IsDisposed Then Return False
                                    Using foo As New diaMsgBox("An updated license has been downloaded. A restart is required.",
                                                                  "Reboot Required.", True, False, False, True, False, 1, diaMsgBox.FontSize.Font_16)
                                        foo.ShowDialog(Me)
                                        foo.Close()
                                        foo.Dispose()
                                    End Using
                                    ' Set only after the user has dismissed the restart message.
                                    bCloseLaunchPad = True
                                    Return True
                                End If
                            Else
                                ' A failed online check for this ID is logged, and the loop moves
                                ' on to the next ID.
                                LOG.AddMSG("myClsUnlock.CheckLicenseOnline FAILED", True)
                                sLicenseKey = "ASK"
                            End If
                        End If
                    Next
                    ' Reached only when no ID produced a key, since a found key returns inside the
                    ' loop. This assignment makes the test below pass every time.
                    sLicenseKey = "ASK"
                    If sLicenseKey = "ASK" Or sLicenseKey = "" Then
                        If sAllMACs.Length >= 1 Then
                            If sAllMACs(0) IsNot Nothing Then
                                ' InputBox returns an empty string on Cancel, which the blank
                                ' check below catches. Only the first ID is shown, even when
                                ' several exist.
                                Dim sLic As String = InputBox("Enter License Key." + vbCrLf + "System ID: " & sAllMACs(0).Trim.ToUpper,
                                                              "License Key Not Found", , 640, 0)
                                If sLic.Trim <> "" Then
                                    ' IsNumeric accepts text such as "12.5", which
                                    ' Integer.TryParse then rejects, so such input returns False
                                    ' with nothing logged.
                                    If IsNumeric(sLic) Then
                                        Dim iKey As Integer = 0
                                        Dim bTryFailed As Boolean = False
                                        Try
                                            If Integer.TryParse(sLic.Trim.ToUpper, iKey) = False Then bTryFailed = True
                                        Catch ex As Exception
                                            bTryFailed = True
                                        End Try

                                        If bTryFailed Then
                                            Return False
                                        End If

                                        ' An accepted key is saved trimmed and uppercased. The
                                        ' result depends only on whether that write succeeded, and
                                        ' bCloseLaunchPad is not set on this path.
                                        If myClsUnlock.Validate_UnlockAgainstAllMACs(iKey) Then
                                            Dim bFailure As Boolean = False
                                            Try
                                                File.WriteAllText(_LicensePath, sLic.Trim.ToUpper)
                                            Catch ex As Exception
                                                bFailure = True
                                            End Try
                                            If Not bFailure Then
                                                Return True
                                            Else
                                                Return False
                                            End If
                                        Else
                                            LOG.AddMSG("License Key is NOT valid", False)
                                            Return False
                                        End If
                                    Else
                                        ' Logged only; control falls through to the final Return
                                        ' False.
                                        LOG.AddMSG("License Key was NOT numeric", False)
                                    End If
                                Else
                                    LOG.AddMSG("License Key was NULL", False)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Shows diaUpdate once the warranty date has passed and no snooze is still running. An OK or
    ''' Yes answer opens an upgrade request page for this system name with the system's default URL
    ''' handler.
    ''' </summary>
    Private Sub UpgradeReminder()
        If glob_ProgramSettings IsNot Nothing Then
            If glob_ProgramSettings.SoftwareWarrantyDate IsNot Nothing AndAlso
                    glob_ProgramSettings.SoftwareWarrantyDate.Trim <> "" Then

                Dim bTryFailed As Boolean = False
                Dim dtVal As Date
                Try
                    ' DateTime.Parse follows the current culture. Text it cannot read is logged,
                    ' and no reminder is shown.
                    dtVal = DateTime.Parse(glob_ProgramSettings.SoftwareWarrantyDate.Trim)
                Catch ex As Exception
                    LOG.AddMSG("frmUI->UpgradeReminder-> Error while parsing SaoftwareWarrantyDate Program Setting", True)
                    bTryFailed = True
                End Try

                If Not bTryFailed Then

                    ' A date with no time part parses as midnight, so the reminder is due from the
                    ' start of the warranty day itself.
                    If Now > dtVal Then
                        Dim bShowDialog As Boolean = False
                        If glob_ProgramSettings IsNot Nothing Then
                            ' An unset snooze value, judged by both the Nothing test and its text
                            ' form, shows the dialog at once. A set value shows it only after that
                            ' moment has passed.
                            If glob_ProgramSettings.SnoozeRemindersUntil <> Nothing Then
                                If glob_ProgramSettings.SnoozeRemindersUntil.ToString <> "1/1/0001 12:00:00 AM" Then
                                    bTryFailed = False
                                    Dim dtReminder As DateTime
                                    Try
                                        dtReminder = glob_ProgramSettings.SnoozeRemindersUntil
                                    Catch ex As Exception
                                        LOG.AddMSG("frmUI->UpgradeReminder-> ERROR while reading SnoozeReminderUntil Value from program Settings", True)
                                        bTryFailed = True
                                    End Try
                                    If Not bTryFailed Then
                                        If Now > dtReminder Then
                                            bShowDialog = True
                                        Else
                                            bShowDialog = False
                                        End If
                                    Else
                                        bShowDialog = False
                                        ' When the snooze value cannot be read, the method leaves
                                        ' without prompting.
                                        Exit Sub
                                    End If
                                Else
                                    bShowDialog = True
                                End If
                            Else
                                bShowDialog = True
                            End If
                        Else
                            bShowDialog = False
                        End If

                        If bShowDialog Then
                            Dim _dialog As DialogResult = DialogResult.None
                            Using foo As New diaUpdate()
                                _dialog = foo.ShowDialog(Me)
                                foo.Close()
                                foo.Dispose()
                            End Using

                            ' OK and Yes both count as agreement; any other result does nothing.
                            If _dialog = DialogResult.OK Or _dialog = DialogResult.Yes Then
                                Dim sysName As String = "NA"
                                If glob_ProgramSettings IsNot Nothing Then
                                    ' "NA" is used when settings are absent. EscapeDataString
                                    ' encodes the name for the query string, so "Main Room"
                                    ' becomes "Main%20Room".
                                    sysName = glob_ProgramSettings.SystemName.Trim
                                End If

                                Dim validationurl As String = "http://www.obravia.com/upgraderequest.php?sys=" & Uri.EscapeDataString(sysName)
                                Try
                                    ' Failures to launch the page are swallowed without logging.
                                    Process.Start(validationurl)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Goes through four connections, matching controls 1–4 with settings indexes 1–4. An enabled
    ''' connection with a port has its translator closed and reopened. A disabled one is just
    ''' closed. Shared memory is set up only when the per-connection setting, the OS check and a
    ''' current warranty all hold.
    ''' </summary>
    Public Sub InitExternalData()
        'declare an array of external control
        If glob_RTDSettings IsNot Nothing Then
            Dim bUnlock As Boolean = False

            Dim sVersionString As String = glob_GetWindowsVersion()
            LOG.AddMSG("OS Version is [ " + sVersionString + " ]", False)

            ' A plain substring test: any version text containing "10" or "11" passes, and text
            ' such as "6.1.7601" fails.
            If Not String.IsNullOrEmpty(sVersionString) AndAlso (sVersionString.Trim.Contains("10") Or sVersionString.Trim.Contains("11")) Then
                'this is windows 10 compatible version
                bUnlock = True
            Else
                'this is NOT windows 10, do not allow active mode
                bUnlock = False
            End If

            ' Stays False unless the warranty date parses and falls on today or later.
            Dim bNoCloseRTDMemoryMap As Boolean = False


            'first we will look for the SoftwareDate, this will tell us if the software is covered by our warranty or not.  This will help us determine weather or not we will setup Shared Memory 


            If String.IsNullOrEmpty(glob_ProgramSettings.SoftwareWarrantyDate) Then
                LOG.AddMSG("SoftwareWarrantyDate is NULL", False)
            Else
                Dim dtWarranty As Date = Date.MinValue
                Try
                    ' Unreadable text becomes MinValue and is treated the same as a missing date.
                    dtWarranty = Date.Parse(glob_ProgramSettings.SoftwareWarrantyDate)
                Catch ex As Exception
                    dtWarranty = Date.MinValue
                End Try
                If dtWarranty <> Date.MinValue Then
                    ' Compared with today's date at midnight, so a warranty ending today still
                    ' counts as current.
                    If dtWarranty >= Now.Date Then
                        LOG.AddMSG("SoftwareWarrantyDate is Current", False)
                        bNoCloseRTDMemoryMap = True
                    End If
                End If
            End If

            ' Array positions 0–3 hold controls 1–4, while the settings use 1–4, hence the "+ 1"
            ' on every lookup.
            Dim aUCExternalData() As ucExternalData = {Me.UcExternalData1, Me.UcExternalData2, Me.UcExternalData3,
                Me.UcExternalData4}

            Dim iConnectionIndex As Integer = 0
            For iConnectionIndex = 0 To 3
                Dim uc As ucExternalData = aUCExternalData(iConnectionIndex)
                If glob_RTDSettings.RTD_Enabled(iConnectionIndex + 1) Then
                    LOG.AddMSG("Configuring RTD #" & (iConnectionIndex + 1), False)
                    Dim sSerialPort As String = glob_RTDSettings.RTD_Connection(iConnectionIndex + 1)
                    Dim sDLLPath As String = glob_RTDSettings.RTD_DLLPath(iConnectionIndex + 1)
                    Dim sOnConnectMessage As String = glob_RTDSettings.RTD_OnConnectMessage(iConnectionIndex + 1)

                    ' With no port saved, only a message is logged and the translator is left as
                    ' it is. Otherwise the old translator is closed first, the connect message is
                    ' assigned, and then the translator is opened with the current port, DLL path
                    ' and DTR/RTS flags.
                    If sSerialPort <> "" Then
                        uc.CloseTranslator()
                        LOG.AddMSG("Opening RTD" & iConnectionIndex + 1 & ": " & sDLLPath & " ,RTS=" & glob_RTDSettings.RTD_UseRTS(iConnectionIndex + 1).ToString() & " ,DTR=" & glob_RTDSettings.RTD_UseDTR(iConnectionIndex + 1).ToString() & " ,onConnect=" & sOnConnectMessage, False)
                        uc._ConMeth.OnConnectMessage = sOnConnectMessage
                        uc.InitializeTranslator(sSerialPort, sDLLPath, glob_RTDSettings.RTD_UseDTR(iConnectionIndex + 1), glob_RTDSettings.RTD_UseRTS(iConnectionIndex + 1))


                        'we will only configure shared memory if the SoftwareWarrantyDate is still valid (for Active Mode Enabled)
                        If glob_RTDSettings.RTD_SharedMemory(iConnectionIndex + 1) And bUnlock And bNoCloseRTDMemoryMap Then
                            LOG.AddMSG("ConfigureSharedMemory(RTD" & iConnectionIndex + 1 & ")", False)
                            ' Memory names follow the connection number: "RTD1" to "RTD4".
                            uc.ConfigureSharedMemory("RTD" & iConnectionIndex + 1)

                        End If
                    Else
                        LOG.AddMSG("#" & iConnectionIndex + 1 & " External Data Port is set to active, but no COM port data has been saved.", False)
                    End If
                Else
                    LOG.AddMSG("RTD #" & iConnectionIndex + 1 & " is not in use", False)
                    ' A disabled connection's translator is closed even if it was never opened.
                    uc.CloseTranslator()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Configures both XML parsers the same way from their own settings. Each timer is stopped
    ''' before its source and credentials change and restarted afterwards. A parser whose source
    ''' type is NotSelected is stopped and cleared instead.
    ''' </summary>
    Public Sub InitStatCrew()

        ' Made visible even when the parser is not in use.
        UcStatCrew1.Visible = True

        If glob_RTDSettings.StatCrewXMLSrcType <> ucStatCrew.XMLSrcType.NotSelected Then

            LOG.AddMSG("Loading XML Parser #1", False)
            UcStatCrew1.StopTimer()
            With UcStatCrew1
                ._srctype = glob_RTDSettings.StatCrewXMLSrcType
                ._FTPPassword = glob_RTDSettings.StatCrewFTP_PWD
                ._FTPUsername = glob_RTDSettings.StatCrewFTP_Un
                ._HTTPUsername = glob_RTDSettings.StatCrewHTTP_Un
                ._HTTPPassword = glob_RTDSettings.StatCrewHTTP_PWD
                .XMLSrcPath = glob_RTDSettings.StatCrewXMLPath
                .XPathDefinitionFile = glob_RTDSettings.StatCrewXPathDef
            End With
            LOG.AddMSG("XML Parser #1 SRCType = " & UcStatCrew1._srctype.ToString, False)
            LOG.AddMSG("XML Parser #1 XMLPath = " & glob_RTDSettings.StatCrewXMLPath, False)
            LOG.AddMSG("XML Parser #1 XML Def File = " & glob_RTDSettings.StatCrewXPathDef, False)

            ' A non-numeric interval is written back into the settings object as "30".
            If Not IsNumeric(glob_RTDSettings.StatCrewRefreshTimeInSeconds) Then
                glob_RTDSettings.StatCrewRefreshTimeInSeconds = "30"
            End If
            Dim interval As Integer = 0
            ' IsNumeric passes text such as "12.5", which TryParse rejects, so that also ends up
            ' as 30.
            If Integer.TryParse(glob_RTDSettings.StatCrewRefreshTimeInSeconds, interval) = False Then
                interval = 30
            End If

            ' Accepted range is 1–120 seconds; 0 or 300 become 30. This correction is not written
            ' back to settings.
            If interval >= 1 And interval < 121 Then
                UcStatCrew1.RefreshTime = interval
            Else
                interval = 30
                UcStatCrew1.RefreshTime = interval
            End If
            UcStatCrew1.StartTimer()
        Else
            LOG.AddMSG("XML Parser #1 - Not in use", False)
            UcStatCrew1.StopTimer()
            ' Clearing happens after stopping, so no refresh runs against a parser being emptied.
            UcStatCrew1.ClearAll()
        End If

        UcStatCrew2.Visible = True

        If glob_RTDSettings.StatCrew2XMLSrcType <> ucStatCrew.XMLSrcType.NotSelected Then
            LOG.AddMSG("Loading XML Parser #2", False)
            UcStatCrew2.StopTimer()
            With UcStatCrew2
                ._srctype = glob_RTDSettings.StatCrew2XMLSrcType
                ._FTPPassword = glob_RTDSettings.StatCrew2FTP_PWD
                ._FTPUsername = glob_RTDSettings.StatCrew2FTP_Un
                ._HTTPUsername = glob_RTDSettings.StatCrew2HTTP_Un
                ._HTTPPassword = glob_RTDSettings.StatCrew2HTTP_PWD
                .XMLSrcPath = glob_RTDSettings.StatCrew2XMLPath
                .XPathDefinitionFile = glob_RTDSettings.StatCrew2XPathDef
            End With
            LOG.AddMSG("XML Parser #2 SRCType = " & UcStatCrew2._srctype.ToString, False)
            LOG.AddMSG("XML Parser #2 XML Path = " & glob_RTDSettings.StatCrew2XMLPath, False)
            LOG.AddMSG("XML Parser #2 XML Def File = " & glob_RTDSettings.StatCrew2XPathDef, False)

            ' Same interval handling as parser #1: the settings text is repaired, then values
            ' outside 1–120 become 30.
            If Not IsNumeric(glob_RTDSettings.StatCrew2RefreshTimeInSeconds) Then
                glob_RTDSettings.StatCrew2RefreshTimeInSeconds = "30"
            End If
            Dim interval As Integer = 0
            If Integer.TryParse(glob_RTDSettings.StatCrew2RefreshTimeInSeconds, interval) = False Then
                interval = 30
            End If

            If interval >= 1 And interval < 121 Then
                UcStatCrew2.RefreshTime = interval
            Else
                interval = 30
                UcStatCrew2.RefreshTime = interval
            End If
            UcStatCrew2.StartTimer()
        Else
            LOG.AddMSG("XML Parser #2 - Not in use", False)
            UcStatCrew2.StopTimer()
            UcStatCrew2.ClearAll()
        End If
    End Sub

    ''' <summary>
    ''' Measures one throwaway button to size a grid, then adds the same number of buttons to each
    ''' of Panel1–Panel10. Buttons are numbered continuously across all ten panels.
    ''' </summary>
    Private Sub Setup_4_AddUCMediaBtns_NEW()
        Dim sz As Size
        Using tmpBtn As New ucMediaBtn
            sz = tmpBtn.Size
        End Using

        If sz.Width > 0 Then
            ' Example: a Panel1 width of 1000, a scroll bar of 17 and a button width of 120 give
            ' 983 / 120 = 8.19, so 8 columns. That makes 150 / 8 = 18 rows, 144 buttons per panel
            ' and a grid width of 960.
            Dim iColumns As Integer = Math.Floor(CDec((Panel1.Width - SystemInformation.VerticalScrollBarWidth) / sz.Width))
            ' A panel narrower than one button gives 0 columns. Leaving here avoids dividing by
            ' zero for the row count.
            If iColumns = 0 Then Exit Sub
            Dim iRowsPerPanel As Integer = Math.Floor(150 / iColumns)
            Dim iWidth As Integer = (iColumns * sz.Width)

            'modifies column and row count
            For ip As Integer = 1 To 10
                ' Each panel is given the grid width, then has its layout suspended so adding many
                ' buttons does not trigger a layout pass per button.
                AdjustPanelSize_Location("Panel" & ip.ToString, iWidth)
                Dim panel As Panel = Me.Controls.Item("Panel" & ip.ToString)
                If panel IsNot Nothing Then panel.SuspendLayout()
            Next


            Dim btn As Object
            Try
                Dim iTotalPerPanel As Integer = iColumns * iRowsPerPanel
                Dim iButtonCountIndex As Integer = 0
                Dim iTotalButtonIndex As Integer = 0
                Dim iButtonPageIndex As Integer = 0

                For iButtonPageIndex = 1 To 10
                    log_dspl("Adding ButtonPage #" + iButtonPageIndex.ToString)
                    For iButtonCountIndex = 1 To iTotalPerPanel
                        btn = New ucMediaBtn()
                        ' Name and Tag use the running index, so in the example Panel2 starts at
                        ' Button144. The thumbnail carries the same index as its button.
                        btn.Name = "Button" & iTotalButtonIndex
                        btn.Tag = iTotalButtonIndex
                        btn.picbox_ThumbNail.Tag = iTotalButtonIndex

                        If glob_ProgramSettings IsNot Nothing Then
                            btn.UseDefaultStyle = glob_ProgramSettings.MediaBTN_DefaultStyle
                        End If

                        Add_ucMediaButtonToPanel("Panel" & iButtonPageIndex.ToString, btn)
                        iTotalButtonIndex += 1
                    Next
                Next
                ' Holds the button count, one past the last index: 1440 in the example.
                iMaxButtonIndex = iTotalButtonIndex
            Finally
                For ip As Integer = 1 To 10
                    Dim panel As Panel = Me.Controls.Item("Panel" & ip.ToString)
                    If panel IsNot Nothing Then panel.ResumeLayout(True)
                Next
            End Try

            Refresh_PanelByName("Panel1")
        End If
    End Sub

    ''' <summary>
    ''' Matches top-level controls by trimmed, case-insensitive name and refreshes only the first
    ''' match. A blank name does nothing.
    ''' </summary>
    Private Sub Refresh_PanelByName(ByVal sPanelName As String)
        If String.IsNullOrEmpty(sPanelName.Trim) = False Then
            Dim c As Control
            For Each c In Me.Controls
                If c IsNot Nothing Then
                    If c.Name.Trim.ToLower = sPanelName.Trim.ToLower Then
                        c.Refresh()
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives the button a margin, adds it to the named top-level panel and wires its events to the
    ''' form's handlers. When no panel has that name, the button is neither added nor wired. A
    ''' control of that name that is not a Panel throws on the cast and is logged.
    ''' </summary>
    Private Sub Add_ucMediaButtonToPanel(ByVal sPanelName As String, ByRef btn As ucMediaBtn)
        If String.IsNullOrEmpty(sPanelName.Trim) = False Then
            If btn IsNot Nothing Then
                btn.Margin = New Padding(0, 1, 1, 1)
                Try
                    Dim pnl As Panel
                    pnl = Controls.Item(sPanelName)
                    If pnl IsNot Nothing Then
                        pnl.Controls.Add(btn)
                        btn.AllowDrop = True
                        ' Handlers are added here for each button, and none are removed in this
                        ' method.
                        AddHandler btn._MouseUp, AddressOf myMouseUp
                        AddHandler btn._DoubleClick, AddressOf myMouseDblClick
                        AddHandler btn.DragOver, AddressOf ucMediaBtn_DragOver_ScrollHandler
                        AddHandler btn.clsMediaBtnUpdate_Loop, AddressOf UpdateClsMediaBtn_Loop
                        AddHandler btn.clsMediaBtnUpdate_BugOverlay, AddressOf UpdateClsMediaBtn_ShowBug
                        AddHandler btn.clsMediaBtnUpdate_Transition, AddressOf UpdateClsMediaBtn_Transition
                    End If
                Catch ex As Exception
                    LOG.AddMSG("Add_ucMediaButtonToPanel Failed to find control " + sPanelName, True)
                End Try
            End If
        End If
    End Sub

End Class
